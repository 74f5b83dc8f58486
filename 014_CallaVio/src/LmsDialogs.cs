/*
 * Presents a login dialog that checks a host, user name and password against an LMS web service
 * and reports the outcome through MessageHandler events. Login requires all three text boxes to be
 * filled and the host to parse and resolve through DNS. It then calls CourseInfo.syncroinit with
 * the MD5 of the password's UTF-8 bytes and, if that fails, with the MD5 of its UTF-16 bytes. The
 * OK button runs Login through a BackgroundWorker, so window state is set through
 * SetDialogResultOK. FireAutoLogin calls Login directly and hides the form on success, and callers
 * read UserLoginOK and GetCourseInfo afterwards.
 */
using System;
using System.Text;
using System.Resources;
using System.Security.Cryptography;
using System.Windows.Forms;
using PridelioLmsUtils;

namespace CallaVio {       
    ///<summary>
    /// Γενικά τμήματα προγραμμάτων LMS
    ///</summary>
    public class LmsDialogsErrorCodes
    {
        /// <summary>
        /// Codes passed to MessageHandler.postErrorCode: an unresolvable host, a rejected login, or
        /// a login that failed with an authentication error and left the CourseInfo without
        /// properties.
        /// </summary>
        public enum LmsDialogErrors {InvalidHost, LmsInitFailed, NoCoursesAvailable};
        /// <summary>
        /// Private constructor: the class only hosts the nested enum and is never instantiated.
        /// </summary>
        private LmsDialogsErrorCodes(){}
    }

    public class LmsDialogsMessageCodes
    {
        public enum Modes {LOGIN, DOWNLOAD, UPLOAD};
        /// <summary>
        /// Codes passed to MessageHandler.postMessageCode; Login posts only ConnectionEstablished.
        /// </summary>
        public enum LmsDialogMessages {ConnectionEstablished, ReadyToDownload, ReadyToUpload, CancelButtonWasPressed};
        private LmsDialogsMessageCodes(){}
    }


    /// <summary>
    /// Signature of the handler hooked to BackgroundWorker.DoWork; AsyncLogin matches it and
    /// returns Login's boolean boxed as object.
    /// </summary>
    public delegate object DoWorkEventHandler(object parameters);
    /// <summary>
    /// Signature of the handler hooked to BackgroundWorker.WorkCompleted, matched by
    /// BackgroundWorkCompleted.
    /// </summary>
    public delegate void WorkCompletedEventHandler(object result);

    ///<summary>
    /// Δημιουργεί το παράθυρο του login
    ///</summary>
    public class LmsLogin : System.Windows.Forms.Form, System.IDisposable
    {	
        ///<summary>
        ///Worker thread για την εκτέλεση του login
        ///</summary>
        private BackgroundWorker m_backgroundWorker;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;		
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.TextBox tbUsername;
        private System.Windows.Forms.TextBox tbPassword;
        private System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.Label IP;
        private System.Windows.Forms.TextBox LmsIPTB;	
        /// <summary>
        /// Replaced by a new CourseInfo on every Login call that passes the host check, so
        /// GetCourseInfo returns the object from the latest attempt.
        /// </summary>
        private CourseInfo m_courseinfo;
        /// <summary>
        /// Set by syncroinit when an exception message contains "Error authenticating current
        /// user"; Login clears it first, so it only reflects the current attempt.
        /// </summary>
        private bool m_loginbytemp = false;
        /// <summary>
        /// True only when the login came from FireAutoLogin; it makes a successful Login hide the
        /// form.
        /// </summary>
        private bool autologin = false;
        private string m_wstail;
        /// <summary>
        /// Keeps its previous value when any text box is empty, because Login then returns without
        /// touching it.
        /// </summary>
        protected bool m_UserLoginOK = false;

        public LmsLogin()
        {
            InitializeComponent();
            // Default path appended to the host; set LmsWsPathTail before Login to target another
            // path.
            m_wstail = "/Lms_PD/Services";	
        }

        ///<summary>
        /// Επιστρέφει την κατάληξη της διαδρομής στον LMS server
        ///</summary>
        public string LmsWsPathTail
        {
            get
            {
                return m_wstail;
            }
            set
            {
                m_wstail = value;
            }
        }	
	
        ///<summary>
        /// το textbox "username" 
        ///</summary>
        public string User
        {
            get
            {
                return tbUsername.Text;
            }
            set
            {
                tbUsername.Text = value;
            }
        }
	
        ///<summary>
        ///το textbox "Lms IP address"
        ///</summary>	
        public string LmsIp
        {
            get
            {
                return LmsIPTB.Text;
            }
            set
            {
                LmsIPTB.Text = value;
            }
        }

        ///<summary>
        /// το textbox "password"
        ///</summary>	
        public string Password
        {
            get
            {
                return tbPassword.Text;
            }
            set
            {
                tbPassword.Text = value;
            }
        }
	
        ///<summary>
        ///Επιστρέφει OK αν ο χρήστης είναι έγκυρος
        ///</summary>	
        public bool UserLoginOK
        {
            get
            {
                return m_UserLoginOK;
            }
        }

        ///<summary>
        ///Εκτελεί το login στο LMS χωρίς έλεγχο της ορθότητας των πεδίων
        ///των textbox. Χρησιμοποιείται κυρίως από προγράμματα που δένονται με άλλα 
        ///συστήματα
        ///</summary>
        public bool FireAutoLogin()
        {
            // The flag stays true until the OK button resets it.
            autologin =  true;
            return Login();
        }
	
	
        ///<summary>
        ///Κάνει την αυθεντικοποίηση του χρήστη στο LMS
        ///</summary>
        private bool Login()
        {
            string TempUser = tbUsername.Text;
            // encode the plain password text into an MD5 hash
            string TempPassword = tbPassword.Text;
            string tempip = LmsIPTB.Text;
            // Cleared so a flag left by an earlier attempt cannot choose the NoCoursesAvailable
            // error.
            m_loginbytemp = false;
            // With any empty field nothing is posted and the dialog stays open; Login just returns
            // the current m_UserLoginOK.
            if (tempip.Length > 0 && TempUser.Length > 0 && TempPassword.Length > 0) {		
                string UrlLms = "http://" + tempip + LmsWsPathTail;
                // The host must be accepted by Uri.CheckHostName and also resolve; otherwise
                // InvalidHost is posted and no request is made.
                if (IsHostname(tempip))
                {	
                    m_courseinfo = new CourseInfo();
                    System.Text.Encoding enc = System.Text.Encoding.UTF8;
                    byte[] code = enc.GetBytes(TempPassword);
                    MD5 md5 = new MD5CryptoServiceProvider();
                    Byte[] hash = md5.ComputeHash(code);
                    // A 16-byte MD5 becomes 32 uppercase hex characters.
                    string strHashData = ByteArrayToString(hash).ToUpperInvariant();

                    // First attempt uses the UTF-8 bytes of the password; the second, below, uses
                    // UTF-16 little-endian bytes, so the same text yields a different hash.
                    if (syncroinit(UrlLms, tempip, TempUser, strHashData)==false) { 
                        System.Text.UnicodeEncoding enc2 = new System.Text.UnicodeEncoding();
                        code = enc2.GetBytes(TempPassword);
                        md5 = new MD5CryptoServiceProvider();
                        hash = md5.ComputeHash(code);
                        strHashData = ByteArrayToString(hash).ToUpperInvariant();

                        if (syncroinit(UrlLms, tempip, TempUser, strHashData)==false)
                        {
                            m_UserLoginOK = false;
                            // Chooses NoCoursesAvailable only when an attempt failed with the
                            // authentication error and the CourseInfo has no properties; every
                            // other failure gives LmsInitFailed.
                            if (m_courseinfo.HasProperties() == false && m_loginbytemp)
                            {
                                // Δεν βρέθηκαν μαθήματα για τον χρήστη αυτό στην αντίστοιχη ομάδα
                                MessageHandler.Instance.postErrorCode(LmsDialogsErrorCodes.LmsDialogErrors.NoCoursesAvailable);
                        
                            }		
                            else {
                                // Ο χρήστης δεν έχει δώσει ορθά τα στοιχεία του
                                MessageHandler.Instance.postErrorCode(LmsDialogsErrorCodes.LmsDialogErrors.LmsInitFailed);
                            }
                            // The dialog closes with DialogResult.OK even on failure, so callers
                            // must read UserLoginOK rather than the dialog result.
                            SetDialogResultOK();
                        } else {
                            m_UserLoginOK = true;
                            if (autologin == true) {
                                this.Hide();
                            }
                            // Only the UTF-16 success path turns keepalive off, and it does not
                            // set DialogResult.
                            PridelioLmsUtils.LmsWorker.Instance.SetKeepalive(false);
                            MessageHandler.Instance.postMessageCode(LmsDialogsMessageCodes.LmsDialogMessages.ConnectionEstablished);
                        }		
                    } else {
                        m_UserLoginOK = true;
                        if (autologin == true) {
                            this.Hide();
                        }
                        SetDialogResultOK();
                        MessageHandler.Instance.postMessageCode(LmsDialogsMessageCodes.LmsDialogMessages.ConnectionEstablished);
                    }
                } else {
                    m_UserLoginOK = false;

                    MessageHandler.Instance.postErrorCode(LmsDialogsErrorCodes.LmsDialogErrors.InvalidHost);
                }
            }		
            return m_UserLoginOK;
        }

        private bool syncroinit(string lmsUrl, string address, string username, string password)
        {
            bool success = false;
            try {
                // Every exception is caught, so a thrown error counts as a failed attempt and
                // Login can go on to the next hash.
                success = m_courseinfo.syncroinit(lmsUrl, address, username, password);
            }catch (Exception e) {				
                // Matches a substring of the message text, so the flag depends on that exact
                // wording from the service layer.
                if (e.Message.IndexOf("Error authenticating current user") != -1) {
                    m_loginbytemp = true;		
                }
            }
            return success;
        }

        ///<summary>
        /// Επιστρέφει το αντικείμενο CourseInfo με τα στοιχεία του χρήστη 
        /// που έκανε login επιτυχώς στο LMS	
        ///</summary>
        public CourseInfo GetCourseInfo()
        {
            return m_courseinfo;
        }	

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Drops the reference to the course data even when Dispose runs from the finalizer.
            if (m_courseinfo != null) {
                m_courseinfo = null;
            }
            if (disposing )
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose( disposing );
        }

	
        ///<summary>
        /// Αρχικοποιεί την οθόνη του login
        ///</summary>
        #region !InitializeComponent!
        private void InitializeComponent()
        {
            this.label3 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.tbUsername = new System.Windows.Forms.TextBox();
            this.tbPassword = new System.Windows.Forms.TextBox();
            this.btnOK = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.IP = new System.Windows.Forms.Label();
            this.LmsIPTB = new System.Windows.Forms.TextBox();
            this.SuspendLayout();
            // 
            // label3
            // 
            this.label3.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.label3.Location = new System.Drawing.Point(16, 16);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(88, 16);
            this.label3.TabIndex = 0;
            this.label3.Text = "Username:*";
            // 
            // label4
            // 
            this.label4.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.label4.Location = new System.Drawing.Point(16, 40);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(88, 16);
            this.label4.TabIndex = 1;
            this.label4.Text = "Password:*";
            // 
            // tbUsername
            // 
            this.tbUsername.Location = new System.Drawing.Point(96, 16);
            this.tbUsername.Name = "tbUsername";
            this.tbUsername.Size = new System.Drawing.Size(120, 20);
            this.tbUsername.TabIndex = 2;
            this.tbUsername.Text = "";
            // 
            // tbPassword
            // 
            this.tbPassword.Location = new System.Drawing.Point(96, 40);
            this.tbPassword.Name = "tbPassword";
            this.tbPassword.PasswordChar = '*';
            this.tbPassword.Size = new System.Drawing.Size(120, 20);
            this.tbPassword.TabIndex = 3;
            this.tbPassword.Text = "";
            // 
            // btnOK
            // 
            this.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnOK.Location = new System.Drawing.Point(16, 104);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(64, 24);
            this.btnOK.TabIndex = 4;
            this.btnOK.Text = "OK";
            this.btnOK.Click += new System.EventHandler(this.btnOK_OnClick);
            // 
            // btnCancel
            // 
            this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnCancel.Location = new System.Drawing.Point(152, 104);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(64, 24);
            this.btnCancel.TabIndex = 5;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(btnCancel_Click);
            // 
            // IP
            // 
            this.IP.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.IP.Location = new System.Drawing.Point(16, 72);
            this.IP.Name = "IP";
            this.IP.Size = new System.Drawing.Size(80, 16);
            this.IP.TabIndex = 6;
            this.IP.Text = "Lms IP:*";
            // 
            // LmsIPTB
            // 
            this.LmsIPTB.Location = new System.Drawing.Point(96, 72);
            this.LmsIPTB.Name = "LmsIPTB";
            this.LmsIPTB.Size = new System.Drawing.Size(120, 20);
            this.LmsIPTB.TabIndex = 7;
            this.LmsIPTB.Text = "";
            // 
            // LmsLogin
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(234, 143);
            this.ControlBox = false;
            this.Controls.Add(this.LmsIPTB);
            this.Controls.Add(this.tbPassword);
            this.Controls.Add(this.tbUsername);
            this.Controls.Add(this.IP);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.label3);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Name = "LmsLogin";
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.Text = "LmsLogin";
            this.Load += new System.EventHandler(this.LmsLogin_Load);
            this.ResumeLayout(false);

        }
        #endregion

        ///<summary>
        ///Όταν πατηθεί το κουμπί "OK" πραγματοποιείται 
        ///αυθεντικοποίηση του χρήστη
        ///</summary>
        private void btnOK_OnClick(object sender, System.EventArgs e)
        {
	    // Cleared so a login started from the button does not hide the form on success.
	    autologin = false;
	
	    // Must run at background mode
            m_backgroundWorker = new BackgroundWorker();        
            m_backgroundWorker.DoWork += new DoWorkEventHandler(this.AsyncLogin);
            m_backgroundWorker.WorkCompleted += new WorkCompletedEventHandler(BackgroundWorkCompleted);
            m_backgroundWorker.Run(null);    
	
        }

        ///<summary>
        ///Κάνει έλεγχο εγκυρότητας του host
        ///</summary>
        private bool IsHostname(string host)
        {
            bool ret = false;
            // CheckHostName accepts DNS names and IPv4 or IPv6 literals; anything else gives
            // Unknown and the method returns false without a lookup.
            System.UriHostNameType checktype = System.Uri.CheckHostName(host);
            if (checktype.Equals(System.UriHostNameType.Unknown) == false) {
                try {
                    // Only SocketException is caught here; any other exception from the lookup
                    // propagates to Login.
                    System.Net.Dns.Resolve(host);
                    ret = true;
                } catch (System.Net.Sockets.SocketException) {
                    ret = false;
                }
            }
            return ret;
        }

        ///<summary>
        ///Κλείνει την οθόνη του login
        ///</summary>
        private void btnCancel_Click(object sender, System.EventArgs e)
        {
            // Cancel closes the dialog without touching m_UserLoginOK.
            DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.Hide();
        }

        ///<summary>
        ///Μετατρέπει τον πίνακα από byte του hash σε δεκαεξαδικό String
        ///</summary>
        private static string ByteArrayToString(byte[] arrInput)
        {
            var sb = new StringBuilder(arrInput.Length * 2);
            foreach (byte b in arrInput) {
                // X2 writes each byte as two uppercase hex digits, e.g. 10 becomes "0A" and 255
                // becomes "FF".
                sb.AppendFormat("{0:X2}", b);
            }
            return sb.ToString();        
        }
        //--------------------------------------------------------
        // Φόρτωμα τιμών απο το language file
        //--------------------------------------------------------
        ///<summary>
        /// Φορτώνει τις τιμές της γλώσσας στο παράθυρο
        ///</summary>
        private void LoadLngValues()
        {
            // Localizer returns an empty string when a lookup throws, so a missing resource can
            // leave a control without text.
            this.Text = Localizer.Instance.getLocalizedText("login_title");
            btnCancel.Text = Localizer.Instance.getLocalizedText("close");
            btnOK.Text = Localizer.Instance.getLocalizedText("login");
            IP.Text = Localizer.Instance.getLocalizedText("lmsip");
            label4.Text = Localizer.Instance.getLocalizedText("password");
            label3.Text = Localizer.Instance.getLocalizedText("user");	
        }		
        //---------------------------------------------------------
        //---------------------------------------------------------
        ///<summary>
        ///Όταν φορτώσει την οθόνη του login καθορίζει τις τιμές της γλώσσας
        ///</summary>
        private void LmsLogin_Load(object sender, System.EventArgs e)
        {
            // Runs on Load, so the localized texts replace the defaults from InitializeComponent
            // before the dialog is shown.
            LoadLngValues();
        }
        private delegate void LoginCallback();
        void System.IDisposable.Dispose()
        {
        }


        ///-------------------------------BACKGROUND WORKER METHODS---------------------
        ///<summary>
        /// delegate function to try logging in on a separate thread
        ///</summary>
        private object AsyncLogin(Object parameters)
        {
            // Runs on the worker's thread, which is why Login reaches the window only through
            // SetDialogResultOK.
            return Login();
        }

        ///<summary>
        /// Login runs on the background worker: the window's state is set on its own thread.
        ///</summary>
        private void SetDialogResultOK()
        {
            // When called from another thread, the method re-invokes itself synchronously on the
            // form's thread and returns after DialogResult is set there.
            if (InvokeRequired) {
                Invoke(new MethodInvoker(SetDialogResultOK));
            } else {
                DialogResult = System.Windows.Forms.DialogResult.OK;
            }
        }

        private void BackgroundWorkCompleted(object result)
        {
        }    
    }
}
