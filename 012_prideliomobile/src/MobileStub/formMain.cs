/*
 * Logs a user in through a MobileClient, then shows a student panel, a teacher panel or a message
 * panel, depending on the type of the chosen profile. Server replies are turned into ListView and
 * ComboBox entries whose Tag holds the JSON object, and later handlers read that Tag back to get
 * class, lesson and student ids for the next call. The fields usrProfile, comms and authtoken are
 * shared by all handlers, and the handlers that read usrProfile expect Login to have set it. Most
 * server calls return a response object or null: errorCode 0 means success, any other code shows
 * errorMessage, and null shows "No response from server".
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

using System.IO;
using System.Drawing;

namespace MobileStub
{
    public partial class formMain : Form
    {
        /// <summary>
        /// Profile chosen during Login. Its id and type drive the class and lesson loads, so any
        /// handler that reads it assumes a profile was picked before the handler can run.
        /// </summary>
        pridelio.mobile.JSONProfile usrProfile;
        // we generate the hash key for the client id/client secret based on the client id in case we need it for the signup/change password functionality
        string authtoken;
        /// <summary>
        /// Single client for all server traffic. Login keeps looping while its authorizationKey is
        /// null, and FormClosing calls Logout only when that key is set.
        /// </summary>
        pridelio.mobile.MobileClient comms;

        /// <summary>
        /// Wires the handlers the designer does not set, creates the client and derives authtoken.
        /// No server call happens until the Shown event runs Login.
        /// </summary>
        public formMain()
        {
            // Must run first, because every control subscribed below is created here and would
            // still be null before this call.
            InitializeComponent();

            // event handlers
            this.Shown += new EventHandler(formMain_Shown);
            // Closing the window ends an authorized session on the server through Logout.
            this.FormClosing += new FormClosingEventHandler(formMain_FormClosing);
            // SelectionChangeCommitted is raised only when the user picks an entry, not when code
            // sets SelectedIndex. That is why code paths that change the selection call these
            // handlers directly with null arguments.
            this.cbClasses.SelectionChangeCommitted += new EventHandler(cbClasses_SelectionChangeCommitted);
            this.cbLessonsClass.SelectionChangeCommitted += new EventHandler(cbLessonsClass_SelectionChangeCommitted);
            // Choosing the results tab rebuilds the student rows and their lesson status, in
            // tabMain_Selected.
            this.tabMain.Selected += new TabControlEventHandler(tabMain_Selected);
            this.cbResultsLesson.SelectionChangeCommitted += new EventHandler(cbResultsLesson_SelectionChangeCommitted);
            // The designer sets LabelEdit on lvLessons, so renaming a lesson is done by editing
            // its list text in place.
            this.lvLessons.BeforeLabelEdit += new LabelEditEventHandler(lessons_BeforeLabelEdit);
            // Sends the rename to the server once an edit is committed.
            this.lvLessons.AfterLabelEdit += new LabelEditEventHandler(lessons_AfterLabelEdit);
            // Double-click starts the same in-place edit without waiting for the slow second
            // click.
            this.lvLessons.DoubleClick += new EventHandler(lessons_DoubleClick);
            // Double-clicking a class reuses the Edit button's handler.
            this.lvClass.DoubleClick += new EventHandler(lvClass_DoubleClick);

            // Created once per form and reused for every login, so logging out and back in keeps
            // the same client instance.
            comms = new pridelio.mobile.MobileClient();
            // Client log entries are routed to formMain_Log, which writes them to the console.
            comms.Log += new pridelio.mobile.MobileClient.LogHandler(formMain_Log);

            // These two values feed authtoken only. They are never sent on their own.
            string client_id = @"YOUR_CLIENT_ID";
            string client_secret = @"YOUR_CLIENT_SECRET";
            // authtoken is the MD5 string of the client id followed by the secret. It is passed to
            // comms.Login, RegisterTeacher and RegisterStudent.
            authtoken = pridelio.mobile.MobileTool.ComputeMD5String(client_id + client_secret);

        }

        /// <summary>
        /// Treats a double-click on a class as a request to edit that class.
        /// </summary>
        void lvClass_DoubleClick(object sender, EventArgs e)
        {
            // A double-click on empty space leaves nothing selected, so there is no class to edit.
            if (lvClass.SelectedIndices.Count == 0)
                return;

            // PerformClick runs btUpdateClass_Click, so the double-click and the button share one
            // edit path, including its dialog and reload.
            this.btUpdateClass.PerformClick();
        }

        /// <summary>
        /// Starts an in-place rename of the selected lesson.
        /// </summary>
        void lessons_DoubleClick(object sender, EventArgs e)
        {
            if (lvLessons.SelectedIndices.Count == 0)
                return;

            // BeginEdit puts the item in edit mode. The result arrives later in
            // lessons_AfterLabelEdit with the item index and the new text.
            lvLessons.SelectedItems[0].BeginEdit();            
        }

        #region lessonetails edit handlers

        /// <summary>
        /// Only reports on the status bar that an edit began. It does not cancel or check anything.
        /// </summary>
        void lessons_BeforeLabelEdit(object sender, LabelEditEventArgs e)
        {
            ShowStatus("BeforeLabelEdit()");
        }

        /// <summary>
        /// will trigger event if the user successfully finished editing, which would be after pressing ENTER or when focus was lost and user actually typed something
        /// </summary>
        void lessons_AfterLabelEdit(object sender, LabelEditEventArgs e)
        {
            // WinForms passes a null Label when the user cancels the edit, so no rename is sent
            // and the status is reset.
            if (e.Label == null)
            {
                ShowStatus("OK");
                return;
            }

            // Shows the proposed title before the blocking server call, so the user sees what is
            // being sent.
            ShowStatus(string.Format("AfterLabelEdit() - new title: {0}", e.Label));

            // pick up the stored lesson data
            pridelio.mobile.JSONLesson lesson = (pridelio.mobile.JSONLesson)lvLessons.Items[e.Item].Tag;

            // The lesson id comes from the JSONLesson that PopulateStudentLessons stored in the
            // item's Tag. The list keeps the typed text whatever the reply is, because
            // e.CancelEdit is never set.
            pridelio.mobile.JSONLessonEditResponse r = comms.RenameLesson(lesson.lessonId, e.Label);
            // A null reply means the call got no usable response. A non-null reply is judged by
            // errorCode alone.
            if (r != null)
            {
                // errorCode 0 is the success code throughout this form. Any other value shows the
                // server's errorMessage.
                ShowStatus(r.errorCode == 0 ? "OK" : r.errorMessage);
            }
            else
            {
                // Reached when RenameLesson returned null.
                ShowStatus("Not good response for lesson edit");
            }
        }
        #endregion
        
        /// <summary>
        /// Receives MobileClient log entries and writes each one as a line on the console.
        /// </summary>
        void formMain_Log(string entry)
        {
            Console.WriteLine(entry);
        }

        /// <summary>
        /// Starting login from Shown instead of the constructor lets the login dialogs open with
        /// the visible main window as their owner.
        /// </summary>
        void formMain_Shown(object sender, EventArgs e)
        {
            Login();
        }

        /// <summary>
        /// Ends the server session on close only if one exists, for example not after the user
        /// cancelled at the login dialog.
        /// </summary>
        void formMain_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (comms.authorizationKey != null)
                Logout();
        }

        /// <summary>
        /// Shows a message in the status bar and repaints it at once.
        /// </summary>
        void ShowStatus(string status)
        {
            this.lblStatus.Text = status;
            // The server calls that usually follow block the UI thread. Without this Refresh, the
            // new text would not be painted until the call returned.
            this.statusBar.Refresh();
        }

        /// <summary>
        /// Runs the whole login flow: login dialog, optional signup or password reset,
        /// authentication, profile choice, panel switch and first class load. It returns when
        /// authorized or after the user cancels.
        /// </summary>
        private void Login()
        {
            // One login dialog is reused across every retry, so prefilled credentials and its
            // error label carry over from one pass to the next.
            formLogin dlgLogin = new formLogin();
            formSignup signupForm;
            // Loops until comms.authorizationKey is non-null. This method never assigns the key
            // itself, so the loop relies on the state comms holds after its Login call.
            while (comms.authorizationKey == null)
            {
                DialogResult r = DialogResult.None;
                // Inner loop on the dialog result: OK leaves to authenticate, Retry opens signup,
                // Ignore opens password reset and Cancel closes the app. Every other outcome shows
                // the login dialog again.
                while (r != DialogResult.OK)
                {
                    ShowStatus("Displaying login form");
                    r = dlgLogin.ShowDialog(this);
                    // Retry from the login dialog is the signup request.
                    if (r == DialogResult.Retry)
                    {
                        ShowStatus("Displaying sign up form");
                        // A new signup form is created on each request, so fields typed in an
                        // earlier failed attempt are not kept.
                        signupForm = new formSignup();
                        if (signupForm.ShowDialog(this) == DialogResult.OK)
                        {
                            // Reached only when the signup dialog returned OK. A cancelled signup
                            // falls through and the login dialog reappears.
                            ShowStatus("New account details where entered, attempt registration");
                            // submit registration
                            pridelio.mobile.JSONSimpleResponse registerResponse;

                            // A teacher registration also sends the activation code typed in the
                            // signup form. A student registration sends name, login and password
                            // only.
                            if (signupForm.teacher) // teachers are registered on a different method - the student method no longer works either
                                registerResponse = comms.RegisterTeacher(signupForm.name, signupForm.login, signupForm.password, signupForm.activationcode, authtoken);
                            else   // students can still be registered like this
                                registerResponse = comms.RegisterStudent(signupForm.name, signupForm.login, signupForm.password, authtoken);

                            // Registration counts as successful only with a non-null reply and
                            // errorCode 0.
                            if (registerResponse != null && registerResponse.errorCode == 0)
                            {
                                // autorelogin after registration
                                ShowStatus("OK");
                                MessageBox.Show("Merci, l'inscription c'est passe avec succs, veuillez procder  la connextion", "Inscription avec succs", MessageBoxButtons.OK, MessageBoxIcon.Information);
                                // Copies the new credentials into the login dialog so the next
                                // login uses them without retyping.
                                dlgLogin.Username = signupForm.login;
                                dlgLogin.Password = signupForm.password;
                                // The break leaves the inner loop while r is still Retry, so
                                // control goes straight to comms.Login with the copied credentials
                                // and the login dialog is not shown again.
                                break;
                            }

                            // error during registration, show status, display error and go back to signup
                            ShowStatus("Error during registration to server");
                            // The message shows errorCode and errorMessage, or empty text for both
                            // when the reply was null. Because r is still Retry, the inner loop
                            // then shows the login dialog again.
                            MessageBox.Show("Le compte n'a pas pu tre cr.\n\nErreur: " + (registerResponse != null ? registerResponse.errorCode.ToString() : string.Empty) + "\nMessage: " + (registerResponse != null ? registerResponse.errorMessage : string.Empty), "Inscription avec succs", MessageBoxButtons.OK, MessageBoxIcon.Error);
                        }
                    }
                    
                    // Ignore from the login dialog is the forgotten-password request.
                    if (r == DialogResult.Ignore)
                    {
                        ShowStatus("Displaying ignore form");
                        // The input box takes a title, a prompt and an initial value, which is
                        // empty here.
                        formInputBox dlgInput = new formInputBox("Rinitialiser  mot de passe", "Adresse e-mail", string.Empty);
                        if (dlgInput.ShowDialog(this) != DialogResult.OK)
                        {
                            ShowStatus("OK");
                        }
                        else
                        {
                            // if we did get a sensible response, sent it to the server
                            if (pridelio.mobile.MobileTool.IsValidEmailAddressFormat(dlgInput.Value))
                            {
                                // Reached only for text that MobileTool.IsValidEmailAddressFormat
                                // accepts, so no request is sent for a malformed address.
                                ShowStatus( "Sending reset password instructions to " + dlgInput.Value + " ...");
                                // Whatever the reply, r stays Ignore afterwards, so the login
                                // dialog is shown again.
                                pridelio.mobile.JSONSimpleResponse response = comms.ResetPassword(dlgInput.Value);
                                if (response != null)
                                {
                                    // The status shows OK or the server message. The message box
                                    // below gives the user the same outcome.
                                    ShowStatus(response.errorCode == 0 ? "OK" : response.errorMessage);
                                    if (response.errorCode == 0)
                                        MessageBox.Show("Les instructions ont t envoyes? vrifie ton courriel!", "Instructions envoyes", MessageBoxButtons.OK, MessageBoxIcon.Information);
                                    else
                                        MessageBox.Show(string.Format("Un problme de rseau est survenu! \nCode d'Erreur: {0}\nMessage: {1} \nVeuillez essayez plus it, si le problme persiste, appelez Pridelio", response.errorCode, response.errorMessage), "Une erreur est survenue?", MessageBoxButtons.OK, MessageBoxIcon.Information);
                                }
                                else
                                {
                                    // A null reply from ResetPassword shows only a status line,
                                    // with no message box.
                                    ShowStatus("No response from server");
                                }
                            }
                            else
                            {
                                // Reached when the typed address fails the format check. The
                                // message box quotes the rejected text back to the user.
                                ShowStatus("Error during registration to server");
                                MessageBox.Show("Le format du courriel n'est pas valide: " + dlgInput.Value, "Adresse de courriel illgale", MessageBoxButtons.OK, MessageBoxIcon.Error);
                            }
                        }
                    }
                    
                    // Cancel on the login dialog quits the application.
                    if (r == DialogResult.Cancel)
                    {
                        // close the app
                        Close();
                        // Returning right after Close keeps the code from trying to log in with no
                        // credentials. The FormClosing handler then skips Logout because
                        // authorizationKey is still null.
                        return;
                    }
                } // user entered credentials - now go for it

                // Reached only after the login dialog returned OK, or after a successful signup.
                ShowStatus("Authentication data received, initializing connection");

                // try connection
                pridelio.mobile.JSONLoginResponse r2 = comms.Login(dlgLogin.Username, dlgLogin.Password, authtoken);
                // A null reply writes a network-error note into the login dialog's own label. The
                // outer loop then shows that dialog again with the note visible.
                if (r2 != null)
                {
                    // A non-zero errorCode puts the server message into the same login dialog
                    // label for the next pass.
                    if (r2.errorCode == 0)
                    {
                        // check if we have a valid profile for the user
                        if (r2.data.profiles != null)
                        {
                            // only one profile? pick up this one profile
                            if (r2.data.profiles.Count == 1)
                            {
                                // With exactly one profile it is taken without asking. This branch
                                // does not set comms.userProfile, unlike the multi-profile branch
                                // below.
                                usrProfile = r2.data.profiles[0];
                                this.lblUser.Text = usrProfile.name +" - "+ usrProfile.schoolName;
                                this.mainMenu.Text = usrProfile.name;
                                // Exactly one of the three panels becomes visible for student,
                                // teacher or either admin type. For a type matching none of these
                                // constants all three stay hidden.
                                pnlStudent.Visible = usrProfile.type == pridelio.mobile.JSONConstants.typeStudent;
                                pnlTeacher.Visible = usrProfile.type == pridelio.mobile.JSONConstants.typeTeacher;
                                // Both admin types get the panel whose label says this profile
                                // type cannot be used here.
                                pnlConnectionError.Visible = usrProfile.type == pridelio.mobile.JSONConstants.typeShoolAdmin || usrProfile.type == pridelio.mobile.JSONConstants.typeSysAdmin;
                                ShowStatus("Welcome, " + usrProfile.name + " ...");

                                // login success; go directly to classes
                                PopulateClasses(usrProfile.id, usrProfile.type);
                            }
                            else
                            {
                                // we have a few profiles in the system - user has to select one
                                formProfileSelect profileSelect = new formProfileSelect(r2.data.profiles);
                                // If the profile dialog is cancelled, usrProfile keeps its
                                // previous value and no panel is switched. Whether the outer loop
                                // repeats depends only on authorizationKey.
                                if (profileSelect.ShowDialog(this) == DialogResult.OK)
                                {
                                    // user picked a valid profile
                                    usrProfile = profileSelect.selectedProfile;
                                    // Gives the client the chosen profile as well, so the client
                                    // can use it on later calls.
                                    comms.userProfile = usrProfile;
                                    this.lblUser.Text = usrProfile.name + " - " + usrProfile.schoolName;
                                    this.mainMenu.Text = usrProfile.name;
                                    pnlStudent.Visible = usrProfile.type == pridelio.mobile.JSONConstants.typeStudent;
                                    pnlTeacher.Visible = usrProfile.type == pridelio.mobile.JSONConstants.typeTeacher;
                                    pnlConnectionError.Visible = usrProfile.type == pridelio.mobile.JSONConstants.typeShoolAdmin || usrProfile.type == pridelio.mobile.JSONConstants.typeSysAdmin;
                                    ShowStatus("Welcome, " + usrProfile.name + " ...");

                                    // login success; go directly to classes
                                    PopulateClasses(usrProfile.id, usrProfile.type);
                                }
                            }
                        }
                    }
                    else
                    {
                        // authentication failed
                        dlgLogin.lblStatus.Text = "Une erreur de connexion est survenue: " + r2.errorMessage;
                    }
                }
                else
                {
                    // Shown in the login dialog on the next pass of the outer loop.
                    dlgLogin.lblStatus.Text = "Une erreur de connexion est survenue: aucune connexion rseau";
                }
            } // user not authenticated - loop to show login again

            // Reached only once authorized, because Cancel returns earlier.
            ShowStatus("OK");

        }

        /// <summary>
        /// Ends the server session and hides all three panels. The callers clear the lists and
        /// labels themselves.
        /// </summary>
        private void Logout()
        {
            comms.Logout();
            pnlStudent.Visible = false;
            pnlTeacher.Visible = false;
            pnlConnectionError.Visible = false;
        }

        /// <summary>
        /// Loads the profile's classes and appends them to the lists for that profile type. It
        /// never clears them first, so callers that reload must clear lvClass and cbLessonsClass,
        /// or cbClasses, beforehand.
        /// </summary>
        private void PopulateClasses(int id, int profileType)
        {
            // get list of classes for user Id
            pridelio.mobile.JSONProfileClassesResponse resp = comms.ProfileClasses(id);

            // If either the reply or its data is null, nothing is added and the lists stay as the
            // caller left them.
            if (resp != null)
                if (resp.data != null)
                {
                    // active and finished  if we are a teacher, active only if we are a student
                    if (profileType == pridelio.mobile.JSONConstants.typeStudent) // if we are a student
                    {
                        // Profile type 2 only fills the cbClasses combo on the student panel.
                        // lvClass and cbLessonsClass stay empty for this type.
                        foreach (pridelio.mobile.JSONClass c in resp.data)
                            this.cbClasses.Items.Add(new myListBoxItem(c.title, c));

                        // If the student has no classes, nothing is selected and the class header
                        // labels keep their designer text.
                        if (this.cbClasses.Items.Count > 0)
                        {
                            this.cbClasses.SelectedIndex = 0;
                            // Setting SelectedIndex does not raise SelectionChangeCommitted, so
                            // the handler is called directly to fill the header and lesson list
                            // for the first class.
                            cbClasses_SelectionChangeCommitted(null, null);
                        }
                    }
                    else // all other profiles
                    {
                        // The teacher branch, also taken for admin types, fills lvClass and
                        // cbLessonsClass in the same order.
                        foreach (pridelio.mobile.JSONClass c in resp.data)
                        {
                            // dmeure cours info
                            string postfix;
                            // ConvertJavaDate turns the server's endDate into a DateTime, and the
                            // next line does the same for startDate.
                            DateTime cd = pridelio.mobile.MobileTool.ConvertJavaDate(c.endDate);
                            DateTime cd2 = pridelio.mobile.MobileTool.ConvertJavaDate(c.startDate);
                            // Example: if now is before the start date, only the start note is
                            // added; if now is after the end date, only the end note; for a
                            // running class the postfix is empty.
                            DateTime cdd = DateTime.Now;

                            // Each note ends with " et ". For a class whose end date is earlier
                            // than its start date and which is compared between them, both notes
                            // can appear together.
                            postfix = (cdd < cd2 ? "  Dbutera le: " + cd2.ToShortDateString() + " et " : string.Empty) +
                                (cdd > cd ? "S'est termin le: " + cd.ToShortDateString() + " et " : string.Empty);

                            System.Windows.Forms.ListViewItem lvi = new ListViewItem(c.title + postfix);
                            lvi.Tag = c;
                            // Classes not yet started or already ended are drawn gray. A running
                            // class, with an empty postfix, is drawn black.
                            lvi.ForeColor = postfix.Length > 0 ? Color.Gray : Color.Black;
                            this.lvClass.Items.Add(lvi);
                            // The results tab's class box gets the same text, postfix included,
                            // and the same JSONClass as its Tag.
                            this.cbLessonsClass.Items.Add(new myListBoxItem(c.title + postfix, c));
                        }
                    }
                }
        }

        /// <summary>
        /// Fetches the lessons of a class and appends them. A student gets a status and date row
        /// per lesson in lvResults; other types get plain titles in lvLessons and cbResultsLesson.
        /// Clearing is done by PopulateClasslLessons.
        /// </summary>
        private void PopulateStudentLessons(int classid, int profileType)
        {
            // get list of lessons for class
            pridelio.mobile.JSONClassLessonsResponse resp;
            // Only the teacher type uses the teacher lesson call. The student type and every other
            // type use the student call.
            switch (profileType)
            { 
                case pridelio.mobile.JSONConstants.typeTeacher:
                    resp = comms.ClassLessonsTeacher(classid);
                    break;
                    
                case pridelio.mobile.JSONConstants.typeStudent:
                    resp = comms.ClassLessonsStudent(classid);
                    break;
                    
                default:
                    resp = comms.ClassLessonsStudent(classid);
                    break;
            }
            // A null reply or null data adds nothing, leaving the lists as the caller cleared
            // them.
            if (resp != null && resp.data != null)
            {
                if (profileType == pridelio.mobile.JSONConstants.typeStudent)
                {
                    // lesson list with progress per lesson
                    string date;
                    DateTime dd;
                    foreach (pridelio.mobile.JSONLesson l in resp.data)
                    {
                        // Reset for each lesson, so a status matching none of the five checks
                        // below gets no date text.
                        date = null;
                        // A new lesson shows its creation date, or nothing when dateCreated is
                        // zero or negative.
                        if (l.status == pridelio.mobile.JSONConstants.statusNew) {
                            dd = (( l.dateCreated > 0 ) ? pridelio.mobile.MobileTool.ConvertJavaDate( l.dateCreated ) : DateTime.MinValue );
                            date = (l.dateCreated <= 0 ? string.Empty : dd.ToString());
                        }

                        if (l.status == pridelio.mobile.JSONConstants.statusInProgress)
                        {
                            // In progress prefers the review date, then the last sync date.
                            // Example: reviewDate 0 and lastSyncedDate > 0 shows the sync date
                            // with no prefix; reviewDate > 0 shows the review date after a prefix.
                            dd = (( l.reviewDate > 0 ) ? pridelio.mobile.MobileTool.ConvertJavaDate( l.reviewDate ) : (( l.lastSyncedDate > 0 ) ? pridelio.mobile.MobileTool.ConvertJavaDate( l.lastSyncedDate ) : DateTime.MinValue ));
                            date = (l.reviewDate <= 0 ? (l.lastSyncedDate <= 0 ? string.Empty : dd.ToString()) : "Corrig le " + dd.ToString());
                        }

                        if (l.status == pridelio.mobile.JSONConstants.statusCompleted)
                        {
                            dd = (( l.completedDate > 0 ) ? pridelio.mobile.MobileTool.ConvertJavaDate( l.completedDate ) : DateTime.MinValue );
                            // A completed lesson with no completion date shows the same
                            // placeholder word that the designer uses for empty labels.
                            date = (l.completedDate <= 0 ? "Aucune" : dd.ToString());
                        }

                        if (l.status == pridelio.mobile.JSONConstants.statusInReview)
                        {
                            dd = (( l.completedDate > 0 ) ? pridelio.mobile.MobileTool.ConvertJavaDate( l.completedDate ) : DateTime.MinValue );
                            // In review shows the completion date with a prefix, or nothing when
                            // it is zero or negative.
                            date = (l.completedDate <= 0 ? string.Empty : "Termin le " + dd.ToString());
                        }
                        
                        if (l.status == pridelio.mobile.JSONConstants.statusReviewed)
                        {
                            dd = (( l.reviewDate > 0 ) ? pridelio.mobile.MobileTool.ConvertJavaDate( l.reviewDate ) : DateTime.MinValue );
                            // Reviewed shows the review date, or nothing when it is zero or
                            // negative.
                            date = (l.reviewDate <= 0 ? string.Empty : dd.ToString());
                        }

                        // The three texts line up with the Lesson, Status and Date columns of
                        // lvResults. MobileTool.GetVerbalStatus gives the status wording.
                        System.Windows.Forms.ListViewItem lvi = new ListViewItem(new string[] { l.title, pridelio.mobile.MobileTool.GetVerbalStatus(l.status), date });
                        lvi.Tag = l;
                        // Without this, the ListView paints every subitem with the item's style
                        // and ignores the colour set on the next line.
                        lvi.UseItemStyleForSubItems = false;
                        // The status number is used directly as an index into the five-entry
                        // colour array, so statuses must lie in 0 to 4 or this lookup throws
                        // IndexOutOfRangeException.
                        lvi.SubItems[1].ForeColor = this.lessonStatusColours[l.status];
                        this.lvResults.Items.Add(lvi);
                    }
                }
                else
                {
                    // just placeholder list of lessons available
                    foreach (pridelio.mobile.JSONLesson l in resp.data)
                    {
                        // Teachers get titles only. lvLessons and cbResultsLesson receive each
                        // lesson in the same order, with the JSONLesson as Tag on both.
                        System.Windows.Forms.ListViewItem lvi = new ListViewItem(l.title);
                        lvi.Tag = l;
                        lvLessons.Items.Add( lvi );
                        cbResultsLesson.Items.Add(new myListBoxItem(l.title, l));
                    }
                }
            }
        }

        /// <summary>
        /// Adds one row per student of the class to lbResults, with all four status columns set to
        /// the placeholder until a lesson's results are merged in by PopulateLessonStudentResults.
        /// </summary>
        private void PopulateLessonResults(int classId)
        {
            // get students' results for the lesson
            pridelio.mobile.JSONClassStudentsResponse resp = comms.ClassStudents(classId);
            if (resp != null)
            {
                // A reply with null data adds no rows.
                if (resp.data != null)
                {
                    foreach (pridelio.mobile.JSONStudent s in resp.data)
                    {
                        // Five texts for the five columns: Student, Status, Reviewed, Completed
                        // and Last synced.
                        System.Windows.Forms.ListViewItem lvi = new ListViewItem(new string[] { s.name, "Aucune", "Aucune", "Aucune", "Aucune" });
                        // The row's Tag is a List<object> whose index 0 is the JSONStudent. Index
                        // 1 is later filled with the student's JSONStudentWorkStatus, and other
                        // handlers check Count == 2 for it.
                        lvi.Tag = new List<object>();
                        ((List<object>)lvi.Tag).Add(s);
                        this.lbResults.Items.Add(lvi);
                    }
                }
            }
        }

        /// <summary>
        /// Merges one lesson's work status into the existing lbResults rows, matching on student
        /// id. It adds no rows, so PopulateLessonResults must run first.
        /// </summary>
        private void PopulateLessonStudentResults(int lessonID)
        {                        
            // get lesson data for the students
            pridelio.mobile.JSONStudentWorkStatus r;
            // One call returns the work entries of all students for the lesson.
            pridelio.mobile.JSONLessonWorkResponse resp = comms.LessonWorkToReview(lessonID);
            // check if we have a valid response with data, otherwise not even bother to go through the students
            if (resp != null && resp.data != null)
            {
                // Every existing row is updated. A row whose student has no entry is reset to
                // placeholders by the catch block.
                foreach (System.Windows.Forms.ListViewItem lvi in this.lbResults.Items)
                {
                    // process individual results for each student
                    // try to pull the details out of the response for the student
                    try
                    {
                        // Reads the student id from index 0 of the row's Tag list, as stored by
                        // PopulateLessonResults.
                        int sid = ((pridelio.mobile.JSONStudent)((List<object>)lvi.Tag)[0]).id;
                        // First throws InvalidOperationException when no work entry has this
                        // studentId. The catch block treats that as no work for this student.
                        r = resp.data.First<pridelio.mobile.JSONStudentWorkStatus>(delegate(pridelio.mobile.JSONStudentWorkStatus w) { return w.studentId == sid; });
                        // Status column text comes from MobileTool.GetVerbalStatus.
                        lvi.SubItems[1].Text = pridelio.mobile.MobileTool.GetVerbalStatus(r.status);
                        // Each date column shows the converted date when the value is positive,
                        // otherwise the placeholder.
                        lvi.SubItems[2].Text = r.reviewDate > 0 ? pridelio.mobile.MobileTool.ConvertJavaDate(r.reviewDate).ToString() : "Aucune";
                        lvi.SubItems[3].Text = r.completedDate > 0 ? pridelio.mobile.MobileTool.ConvertJavaDate(r.completedDate).ToString() : "Aucune";
                        lvi.SubItems[4].Text = r.lastSyncedDate > 0 ? pridelio.mobile.MobileTool.ConvertJavaDate(r.lastSyncedDate).ToString() : "Aucune";
                        // save the state on the student work object, otherwise no actions will be possible on
                        // a student who has not even started the lesson
                        ((List<object>)lvi.Tag).Add(r);
                    }
                    catch
                    {
                        // get rid of objects, if there were any before
                        if (((List<object>)lvi.Tag).Count == 2)
                        {
                            ((List<object>)lvi.Tag).RemoveAt(1);
                        }
                        // Clears all four status columns for a student without a matching work
                        // entry, after dropping any stale status from the Tag.
                        lvi.SubItems[1].Text = "Aucune";
                        lvi.SubItems[2].Text = "Aucune";
                        lvi.SubItems[3].Text = "Aucune";
                        lvi.SubItems[4].Text = "Aucune";
                    }
                }
            }
            else
            {
                // no students don't have data for this
                // this is also valid if teacher has not connected all available PCs
                foreach (System.Windows.Forms.ListViewItem lvi in this.lbResults.Items)
                {
                    // With no data for the lesson, every row loses its stored status and shows
                    // placeholders, so the detail dialog later gets a null status.
                    if (((List<object>)lvi.Tag).Count == 2)
                    {
                        ((List<object>)lvi.Tag).RemoveAt(1);
                    }
                    // Same placeholder reset as in the catch block above.
                    lvi.SubItems[1].Text = "Aucune";
                    lvi.SubItems[2].Text = "Aucune";
                    lvi.SubItems[3].Text = "Aucune";
                    lvi.SubItems[4].Text = "Aucune";
                }
            }
        }

        /// <summary>
        /// download a file from given URL into specified file location
        /// </summary>
        private void DownloadFile(string url, string filename)
        {
            // The using block disposes the WebClient whether the download succeeds or throws.
            using (System.Net.WebClient wc = new System.Net.WebClient())
            {
                // Any WebException is passed on to the caller, which must handle it.
                try
                {
                    // blocking op - this might take long on large files, etc.
                    wc.DownloadFile(url, filename);
                }
                catch (System.Net.WebException e)
                {
                    // Rethrowing with throw e resets the exception's stack trace to this line.
                    throw e;
                }
            }
        }

        #region Event Handlers

        /// <summary>
        /// Logs out, clears the profile name and the teacher lists, then runs Login again. Login
        /// blocks until the user authenticates or cancels, which closes the app.
        /// </summary>
        private void btLogout_Click(object sender, EventArgs e)
        {
            ShowStatus("Logging out");
            Logout();
            this.lblUser.Text = string.Empty;
            this.mainMenu.Text = "Options";
            // The teacher lists are cleared here because PopulateClasses only appends and would
            // otherwise duplicate them after the next login.
            this.lvClass.Items.Clear();
            this.lvLessons.Items.Clear();
            this.lbResults.Items.Clear();
            this.cbResultsLesson.Items.Clear();
            this.cbLessonsClass.Items.Clear();
            // Right after Logout this follows whether the client still holds a key.
            this.btLogout.Visible = comms.authorizationKey != null;
            // Login runs within this click handler, so the form stays in the login dialogs until
            // it returns.
            Login();
        }

        /// <summary>
        /// Reloads the lessons and student rows for the class picked in lvClass. When the selection
        /// moves, WinForms raises this once with no item selected and then again with the new item.
        /// </summary>
        private void lvClass_SelectedIndexChanged(object sender, EventArgs e)
        {
            // clear out lesson results data
            this.lvLessons.Items.Clear();
            // Clearing before the selection check means a deselection leaves the lesson and
            // student lists empty.
            this.lbResults.Items.Clear();
            this.cbResultsLesson.Items.Clear();
            this.cbLessonsClass.Text = string.Empty;

            // The empty pass when the selection moves ends here, after the clearing.
            if (this.lvClass.SelectedIndices.Count == 0)
                return;

            pridelio.mobile.JSONClass c = (pridelio.mobile.JSONClass)lvClass.SelectedItems[0].Tag;

            ShowStatus("Loading teacher summaries");
            // Fills lvLessons and cbResultsLesson through PopulateStudentLessons, relying on the
            // clearing done above.
            PopulateStudentLessons(c.id, usrProfile.type);
            ShowStatus("Loading teacher results summaries");
            // Builds the student rows for the class. Their status columns stay as placeholders
            // until a lesson is chosen.
            PopulateLessonResults(c.id);
            // Shows the same class in the results tab's class box by setting its text to the
            // title.
            this.cbLessonsClass.Text = c.title;

            ShowStatus("OK");
        }

        /// <summary>
        /// Mirrors the lesson chosen in lvLessons into the results tab's lesson box.
        /// </summary>
        private void lessons_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (lvLessons.SelectedIndices.Count == 0)
                return;

            // cache lesson data
            pridelio.mobile.JSONLesson l = (pridelio.mobile.JSONLesson)lvLessons.SelectedItems[0].Tag;

            // Sets only the combo's text. No student results are loaded here.
            this.cbResultsLesson.Text = l.title;

            ShowStatus("OK");
        }

        /// <summary>
        /// Fills the student panel header for the selected class and reloads its lessons. The
        /// submit and complete handlers call it with null arguments to refresh, and the arguments
        /// are ignored.
        /// </summary>
        private void cbClasses_SelectionChangeCommitted(object sender, EventArgs e)
        {
            // With no class selected, the header and the lesson list stay as they are.
            if (cbClasses.SelectedItem == null)
                return;

            pridelio.mobile.JSONClass c = (pridelio.mobile.JSONClass)((myListBoxItem)cbClasses.SelectedItem).Tag;
            this.lblClassTitle.Text = c.title;
            this.lblClassDescription.Text = c.description;
            // Expects every class in the student list to carry a teacher object.
            this.lblClassTeacher.Text = c.teacher.name + ", " + c.teacher.contactEmail;
            // Shows the start and end dates as short dates separated by a dash.
            this.lblClassDates.Text = pridelio.mobile.MobileTool.ConvertJavaDate(c.startDate).ToShortDateString() + " - " + pridelio.mobile.MobileTool.ConvertJavaDate(c.endDate).ToShortDateString();

            ShowStatus("Loading teacher summaries");
            // PopulateClasslLessons clears lvResults first, so the lesson rows are rebuilt, not
            // appended.
            PopulateClasslLessons(c.id, usrProfile.type);

            ShowStatus("OK");
        }

        /// <summary>
        /// Rebuilds the results tab for the chosen class: student rows in lbResults and the lesson
        /// choices in cbResultsLesson.
        /// </summary>
        private void cbLessonsClass_SelectionChangeCommitted(object sender, EventArgs e)
        {
            if (cbLessonsClass.SelectedItem == null)
                return;

            ShowStatus("Loading lessons for selected class");
            // The class id comes from the JSONClass stored in the myListBoxItem's Tag.
            int cid = ((pridelio.mobile.JSONClass)((myListBoxItem)cbLessonsClass.SelectedItem).Tag).id;
            // Cleared here because PopulateLessonResults only appends rows.
            lbResults.Items.Clear();
            PopulateLessonResults(cid);
            // This also clears cbResultsLesson, so any previously chosen lesson is dropped and the
            // status columns stay as placeholders until the user picks a lesson.
            PopulateClasslLessons(cid, usrProfile.type);

            ShowStatus("OK");
        }

        /// <summary>
        /// Merges the chosen lesson's work status into the student rows. The teacher action
        /// handlers call it with null arguments to refresh after a change.
        /// </summary>
        private void cbResultsLesson_SelectionChangeCommitted(object sender, EventArgs e)
        {
            // The refresh calls from the action handlers depend on cbResultsLesson still having a
            // selection, and they do nothing without one.
            if (cbResultsLesson.SelectedItem == null)
                return;

            ShowStatus("Loading results for selected lesson");
            // Uses lessonId, not id, from the JSONLesson in the combo entry's Tag.
            int lid = ((pridelio.mobile.JSONLesson)((myListBoxItem)cbResultsLesson.SelectedItem).Tag).lessonId;
            PopulateLessonStudentResults(lid);

            ShowStatus("OK");
        }

        /// <summary>
        /// Uploads a chosen file as a new lesson of the class selected in lvClass. The lesson title
        /// is the file name without its extension.
        /// </summary>
        private void btUploadWork_Click(object sender, EventArgs e)
        {
            // The target is the selected class. Without one nothing is uploaded, even though the
            // status text speaks of a lesson.
            if (lvClass.SelectedIndices.Count == 0)
            {
                ShowStatus("No lesson selected - work was not uploaded");
                return;
            }

            ShowStatus("Uploading work - please select file");
            // Forces a single file, because the dialog is shared and only FileName is read below.
            this.openFileDialog.Multiselect = false;
            if (this.openFileDialog.ShowDialog() == DialogResult.OK)
            {
                string file = this.openFileDialog.FileName;
                // Example: a path ending in Unit 3.pdf gives the title "Unit 3" and the file name
                // "Unit 3.pdf".
                string title = Path.GetFileNameWithoutExtension(file);
                pridelio.mobile.JSONClass currentClass = (pridelio.mobile.JSONClass)lvClass.SelectedItems[0].Tag;

                ShowStatus("Uploading work file " + Path.GetFileName(file));
                // Nothing here reads a result from the upload or reloads the lesson list.
                comms.UploadClassLesson(file, Path.GetFileName(file), currentClass.id, title);

                // Returning skips the OK status, so the upload message stays on the status bar.
                return;
            }

            // Reached only when the file dialog was cancelled.
            ShowStatus("OK");
        }

        /// <summary>
        /// Clears all three lesson targets, then reloads. PopulateStudentLessons fills either
        /// lvResults or lvLessons and cbResultsLesson, depending on the profile type.
        /// </summary>
        private void PopulateClasslLessons(int cid, int profileType)
        {
            lvLessons.Items.Clear();
            cbResultsLesson.Items.Clear();
            lvResults.Items.Clear();
            PopulateStudentLessons(cid, profileType);

        }

        /// <summary>
        /// Rebuilds the student rows of the class with placeholder status columns.
        /// </summary>
        private void PopulateLessonStudents(int cid)
        {
            lbResults.Items.Clear();
            PopulateLessonResults(cid);
        }

        /// <summary>
        /// Deletes the selected lesson on the server, then reloads the lesson lists of its class.
        /// </summary>
        private void btDeleteLesson_Click(object sender, EventArgs e)
        {
            if (lvLessons.SelectedIndices.Count == 0)
            {
                ShowStatus("No lesson selected");
                return;
            }

            // The lesson comes from lvLessons, the teacher's lesson list.
            pridelio.mobile.JSONLesson l = (pridelio.mobile.JSONLesson)lvLessons.SelectedItems[0].Tag;
            // Prefers the class selected in lvClass and falls back to the class committed in
            // cbLessonsClass. With neither, no reload happens.
            pridelio.mobile.JSONClass c = lvClass.SelectedIndices.Count > 0 ? (pridelio.mobile.JSONClass)lvClass.SelectedItems[0].Tag : (cbLessonsClass.SelectedItem != null ? (pridelio.mobile.JSONClass)((myListBoxItem)cbLessonsClass.SelectedItem).Tag : null);
            ShowStatus("Deleting lesson " + l.title);
            // The deletion uses lessonId from the lesson's Tag.
            pridelio.mobile.JSONSimpleResponse r = comms.DeleteLesson(l.lessonId);
            if (r != null)
            {
                ShowStatus(r.errorCode == 0 ? "OK" : r.errorMessage);
                // The lessons are reloaded after any response, including an error, using the class
                // selected in lvClass, or else the one committed in cbLessonsClass.
                if (c != null)
                    PopulateClasslLessons(c.id, usrProfile.type);
            }
        }

        /// <summary>
        /// Reacts only to the results tab, at index 1. The classes tab, at index 0, needs no
        /// reload.
        /// </summary>
        private void tabMain_Selected(object sender, TabControlEventArgs e)
        {
            switch (e.TabPageIndex)
            {
                // Selecting the classes tab keeps its lists as they are.
                case 0:  // first tab
                    break;

                case 1:  // second tab
                    // first pass - update content
                    e.TabPage.Refresh();

                    // second pass - force update on subitems
                    tabMain.Refresh();

                    // Rows are rebuilt first because PopulateLessonStudentResults only writes into
                    // existing rows, and PopulateLessonStudents clears them.
                    if (cbLessonsClass.SelectedItem != null)
                    {
                        // The class id comes from the entry committed in the results tab's class
                        // box.
                        int cid = ((pridelio.mobile.JSONClass)((myListBoxItem)cbLessonsClass.SelectedItem).Tag).id;
                        PopulateLessonStudents(cid);
                    }

                    // Without a chosen lesson, the status columns stay as placeholders.
                    if (cbResultsLesson.SelectedItem != null)
                    {
                        // The lesson id comes from the JSONLesson in the lesson box entry's Tag.
                        int lid = ((pridelio.mobile.JSONLesson)((myListBoxItem)cbResultsLesson.SelectedItem).Tag).lessonId;
                        PopulateLessonStudentResults(lid);
                    }

                    break;
            }
            return;
        }

        private void btViewAssessment_Click(object sender, EventArgs e)
        {
        }

        private void btViewResults_Click(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Opens the detail dialog for exactly one selected student. With zero or several rows
        /// selected, nothing happens.
        /// </summary>
        private void btStudentReviewDetails_Click(object sender, EventArgs e)
        {
            // lbResults allows multiselect, so both no selection and several selected rows are
            // ruled out here.
            if (lbResults.SelectedIndices.Count != 1)
                return;

            // The student is always at index 0 of the row's Tag list.
            pridelio.mobile.JSONStudent usr = (pridelio.mobile.JSONStudent)((List<object>)lbResults.SelectedItems[0].Tag)[0];
            // The work status is passed only when PopulateLessonStudentResults stored one at index
            // 1. Otherwise the dialog gets null.
            pridelio.mobile.JSONStudentWorkStatus state = ((List<object>)lbResults.SelectedItems[0].Tag).Count == 2 ? (pridelio.mobile.JSONStudentWorkStatus)((List<object>)lbResults.SelectedItems[0].Tag)[1] : null;

            formStudentDetail sDetail = new formStudentDetail(usr, state);
            sDetail.ShowDialog(this);
        }

        /// <summary>
        /// Same sequence as btLogout_Click, except that the Logout button's visibility is left
        /// unchanged.
        /// </summary>
        private void menuLogout_Click(object sender, EventArgs e)
        {
            ShowStatus("Logging out");
            Logout();
            this.lblUser.Text = string.Empty;
            this.mainMenu.Text = "Options";
            this.lvClass.Items.Clear();
            this.lvLessons.Items.Clear();
            this.lbResults.Items.Clear();
            this.cbResultsLesson.Items.Clear();
            this.cbLessonsClass.Items.Clear();
            // Blocks in the login dialogs until the user authenticates again or cancels, which
            // closes the app.
            Login();
        }

        /// <summary>
        /// Asks for the current and new password and sends both to the server.
        /// </summary>
        private void menuChangePass_Click(object sender, EventArgs e)
        {
            ShowStatus("Changing password");
            formChangePassword dlgChgPass = new formChangePassword();
            if (dlgChgPass.ShowDialog(this) == DialogResult.OK)
            {
                ShowStatus("Attempt to change password");
                // The dialog's values are sent as typed. The reply decides the status text only.
                pridelio.mobile.JSONSimpleResponse r = comms.ChangePassword(dlgChgPass.passwdCurrent, dlgChgPass.passwdNew);
                if (r != null)
                {
                    ShowStatus(r.errorCode == 0 ? "OK" : r.errorMessage);
                }
                else
                {
                    ShowStatus("No response from server");
                }
            }
            else
            {
                // Cancelling the dialog sends nothing.
                ShowStatus("OK");
            }
        }

        /// <summary>
        /// Asks for a new login e-mail plus the password and sends them to the server.
        /// </summary>
        private void menuChangeLogin_Click(object sender, EventArgs e)
        {
            ShowStatus("Changing login details");
            formChangeLogin dlgChgLogin = new formChangeLogin();
            if (dlgChgLogin.ShowDialog(this) == DialogResult.OK)
            {
                ShowStatus("Attempt to change login details");
                // The password goes with the new e-mail in a single call.
                pridelio.mobile.JSONSimpleResponse r = comms.ChangeLogin(dlgChgLogin.newLoginEmail, dlgChgLogin.password);
                if (r != null)
                {
                    ShowStatus(r.errorCode == 0 ? "OK" : r.errorMessage);
                }
                else
                {
                    ShowStatus("No response from server");
                }
            }
            else
            {
                ShowStatus("OK");
            }
        }

        /// <summary>
        /// Loads the current profile details, lets the user edit them and sends the edited profile
        /// back.
        /// </summary>
        private void menuProfileInfo_Click(object sender, EventArgs e)
        {
            ShowStatus("Changing profile details");
            // The details are fetched fresh from the server, not taken from usrProfile.
            pridelio.mobile.JSONUserProfileResponse profileResp = comms.UserProfile(usrProfile.id);
            if (profileResp == null)
            {
                ShowStatus("No response from server");
                return;
            }
            ShowStatus("Waiting for user input");
            // The profile type is passed along with the fetched data.
            formProfileDetails dlgProfile = new formProfileDetails(profileResp.data, usrProfile.type);
            if (dlgProfile.ShowDialog(this) == DialogResult.OK)
            {
                ShowStatus("Attempt to change profile details");
                pridelio.mobile.JSONSimpleResponse r = comms.ChangeProfileInfo(usrProfile.id, dlgProfile.profile);
                if (r != null)
                {
                    ShowStatus(r.errorCode == 0 ? "OK" : r.errorMessage);
                    // The menu shows the new name only on success. usrProfile itself is not
                    // updated, so lblUser keeps the old name.
                    mainMenu.Text = r.errorCode == 0 ? dlgProfile.profile.name : usrProfile.name;
                }
                else
                {
                    ShowStatus("No response from server");
                }
            }
            else
            {
                ShowStatus("OK");
            }
        }

        #endregion

        #region classes management

        /// <summary>
        /// class create event
        /// </summary>
        private void btCreateClass_Click(object sender, EventArgs e)
        {
            // Creates a class from the details dialog, then reloads the class lists on success.
            ShowStatus("Creating new class");
            // Starts from empty text fields, zero start and end dates and an empty activation
            // code.
            formClassDetails dlgClass = new formClassDetails(string.Empty, string.Empty, 0, 0, string.Empty);
            dlgClass.Text = "Create new class";
            if (dlgClass.ShowDialog(this) != DialogResult.OK)
            {
                ShowStatus("OK");
                return;
            }

            ShowStatus("Attempting to create class");
            // Only name, description and the two dates are sent.
            pridelio.mobile.JSONClassUpdateResponse r = comms.CreateClass(dlgClass.className,
                                                                        dlgClass.classDescription,
                                                                        dlgClass.classStartdate,
                                                                        dlgClass.classEnddate);

            if (r != null)
            {
                if (r.errorCode == 0)
                {
                    // Both teacher lists are cleared because PopulateClasses only appends to them.
                    lvClass.Items.Clear();
                    cbLessonsClass.Items.Clear();
                    PopulateClasses(usrProfile.id, usrProfile.type);
                }
                // On failure the lists keep their old contents and the status shows the server
                // message.
                ShowStatus(r.errorCode == 0 ? "OK" : r.errorMessage);
            }
            else
            {
                ShowStatus("No response from server");
            }

        }

        /// <summary>
        /// Edits the selected class through the details dialog, prefilled from its stored
        /// JSONClass, and reloads the lists on success.
        /// </summary>
        private void btUpdateClass_Click(object sender, EventArgs e)
        {
            
            if (lvClass.SelectedIndices.Count == 0)
            {
                ShowStatus("No class selected");
                return;
            }

            ShowStatus("Updating class");

            pridelio.mobile.JSONClass oldClass = (pridelio.mobile.JSONClass)lvClass.SelectedItems[0].Tag;
            // The activation code is shown in the dialog, but it is not among the values that
            // UpdateClass sends.
            formClassDetails dlgClass = new formClassDetails(oldClass.title, oldClass.description, oldClass.startDate, oldClass.endDate, oldClass.activationCode);
            dlgClass.Text = "Update class";
            if (dlgClass.ShowDialog(this) != DialogResult.OK)
            {
                ShowStatus("OK");
                return;
            }

            ShowStatus("Attempting to update class");

            // The class is found by its stored id. Name, description and both dates are replaced
            // by the dialog values.
            pridelio.mobile.JSONClassUpdateResponse r = comms.UpdateClass(oldClass.id,
                                                                        dlgClass.className,
                                                                        dlgClass.classDescription,
                                                                        dlgClass.classStartdate,
                                                                        dlgClass.classEnddate);

            if (r != null)
            {
                if (r.errorCode == 0)
                {
                    // The reload rebuilds the lists with no class selected, so the lesson and
                    // student lists are not reloaded here.
                    lvClass.Items.Clear();
                    cbLessonsClass.Items.Clear();
                    PopulateClasses(usrProfile.id, usrProfile.type);
                }
                ShowStatus(r.errorCode == 0 ? "OK" : r.errorMessage);
            }
            else
            {
                ShowStatus("No response from server");
            }
        }

        /// <summary>
        /// Deletes the selected class after a yes or no confirmation, then reloads the class lists.
        /// </summary>
        private void btDeleteClass_Click(object sender, EventArgs e)
        {
            if (lvClass.SelectedIndices.Count == 0)
            {
                ShowStatus("No class selected");
                return;;
            }

            ShowStatus("Requesting class removal");
            pridelio.mobile.JSONClass cls = (pridelio.mobile.JSONClass)lvClass.SelectedItems[0].Tag;

            // The question names the class and its date range. Answering No leaves everything
            // unchanged.
            if ( MessageBox.Show("Vous tes certain de vouloir supprimer la classe " + cls.title + " et tous les travaux associs " + pridelio.mobile.MobileTool.ConvertJavaDate(cls.startDate).ToShortDateString() + " - " + pridelio.mobile.MobileTool.ConvertJavaDate(cls.endDate).ToShortDateString() + "?", "tes-vous certain?", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
            {
                ShowStatus("OK");
                return;
            }

            ShowStatus("Removing class "+cls.title);

            // The deletion uses the class id stored in the selected item's Tag.
            pridelio.mobile.JSONSimpleResponse r = comms.DeleteClass(cls.id);
            if (r != null)
            {
                if (r.errorCode == 0)
                {
                    // Lists are rebuilt only after a successful delete.
                    lvClass.Items.Clear();
                    cbLessonsClass.Items.Clear();
                    PopulateClasses(usrProfile.id, usrProfile.type);
                }
                ShowStatus(r.errorCode == 0 ? "OK" : r.errorMessage);
            }
            else
            {
                ShowStatus("No response from server");
            }
        }

        /// <summary>
        /// Lets a student join a class by typing its code, then reloads the student's class list.
        /// </summary>
        private void btAddClass_Click(object sender, EventArgs e)
        {
            ShowStatus("Nouvelle classse");
            formInputBox dlgActivate = new formInputBox("Nouvelle classse", "Quel en est le code de la classe:", string.Empty);
            if (dlgActivate.ShowDialog(this) != DialogResult.OK)
            {
                ShowStatus("OK");
                return;
            }

            ShowStatus("Requesting class activation: " + dlgActivate.Value + " ...");
            // The typed code is sent as entered. An empty code is not stopped here.
            pridelio.mobile.JSONClassActivationResponse r = comms.ActivateClass(dlgActivate.Value);
            if (r != null)
            {
                if (r.errorCode == 0)
                {
                    // Only cbClasses is cleared because the student branch of PopulateClasses
                    // fills only it. That call then selects the first class and loads its lessons.
                    cbClasses.Items.Clear();
                    PopulateClasses(usrProfile.id, usrProfile.type);
                }
                ShowStatus(r.errorCode == 0 ? "OK" : r.errorMessage);
            }
            else
            {
                ShowStatus("No response from server");
            }
        }
        #endregion


        #region member
        /// <summary>
        /// Indexed by lesson status in PopulateStudentLessons to colour the Status column. The five
        /// entries cover statuses 0 to 4.
        /// </summary>
        private Color[] lessonStatusColours = { Color.Red, Color.OrangeRed, Color.Green, Color.GreenYellow, Color.Blue };

        #endregion

        #region work actions
        /// <summary>
        /// Downloads the files of the lesson selected on the student panel.
        /// </summary>
        private void btDownloadWork_Click(object sender, EventArgs e)
        {
            if (lvResults.SelectedIndices.Count == 0)
            {
                ShowStatus("No lesson selected");
                return;
            }

            pridelio.mobile.JSONLesson l = (pridelio.mobile.JSONLesson)lvResults.SelectedItems[0].Tag;

            ShowStatus("Requesting lesson file download");
            // Sends the lesson id and the password stored on the lesson.
            pridelio.mobile.JSONDownloadCompleteResponse r = comms.DownloadLessonFiles(l.lessonId, l.password);
            if (r != null)
            {
                ShowStatus(r.errorCode == 0 ? "OK" : r.errorMessage);
            }
            else
            {
                ShowStatus("No response from server");
            }
        }

        // called from the student page
        private void btSubmitWork_Click(object sender, EventArgs e)
        {
            // Uploads the student's work for the selected lesson. The false flag is the only
            // difference from btMarkWorkComplete_Click, which passes true.
            if (lvResults.SelectedIndices.Count == 0)
            {
                ShowStatus("No lesson selected");
                return;
            }

            ShowStatus("Requesting lesson file upload");
            pridelio.mobile.JSONLesson l = (pridelio.mobile.JSONLesson)lvResults.SelectedItems[0].Tag;
            // The upload is identified by lesson id alone, with the flag set to false.
            pridelio.mobile.JSONUploadCompleteResponse r = comms.UploadLessonFiles(l.lessonId, false);

            if (r != null)
            {
                // On success the student panel is refreshed by re-running the class handler, which
                // rebuilds lvResults and so clears the row selection.
                if (r.errorCode == 0)
                {
                    // trigger refresh state
                    cbClasses_SelectionChangeCommitted(null, null);
                }
                ShowStatus(r.errorCode == 0 ? "OK" : r.errorMessage);
            }
            else
            {
                ShowStatus("No response from server");
            }
        }

        // called from the student page
        private void btMarkWorkComplete_Click(object sender, EventArgs e)
        {
            // Same flow as btSubmitWork_Click, but it passes true to UploadLessonFiles.
            if (lvResults.SelectedIndices.Count == 0)
            {
                ShowStatus("No lesson selected");
                return;
            }

            ShowStatus("Requesting lesson file upload");

            pridelio.mobile.JSONLesson l = (pridelio.mobile.JSONLesson)lvResults.SelectedItems[0].Tag;
            // The true flag is the only difference from the submit call.
            pridelio.mobile.JSONUploadCompleteResponse r = comms.UploadLessonFiles(l.lessonId, true);

            if (r != null)
            {
                if (r.errorCode == 0)
                {
                    // trigger refresh state
                    cbClasses_SelectionChangeCommitted(null, null);
                }
                ShowStatus(r.errorCode == 0 ? "OK" : r.errorMessage);
            }
            else
            {
                ShowStatus("No response from server");
            }
        }

        /// <summary>
        /// Downloads one student's files for the lesson chosen in the results tab's lesson box.
        /// </summary>
        private void btDownloadStudentWork_Click(object sender, EventArgs e)
        {
            if (lbResults.SelectedIndices.Count == 0)
            {
                ShowStatus("No student selected");
                return;
            }

            // The student is read before the lesson check, so both selections are required.
            pridelio.mobile.JSONStudent usr = (pridelio.mobile.JSONStudent)((List<object>)lbResults.SelectedItems[0].Tag)[0];
            if (cbResultsLesson.SelectedItem == null)
            {
                ShowStatus("No lesson selected");
                return;
            }
            pridelio.mobile.JSONLesson l = (pridelio.mobile.JSONLesson)((myListBoxItem)cbResultsLesson.SelectedItem).Tag;

            ShowStatus("Requesting lesson file download");
            // This overload also takes the student id, besides the lesson id and its password.
            pridelio.mobile.JSONDownloadCompleteResponse r = comms.DownloadLessonFiles(l.lessonId, usr.id, l.password);

            if (r != null)
            {
                ShowStatus(r.errorCode == 0 ? "OK" : r.errorMessage);
            }
            else
            {
                ShowStatus("No response from server");
            }
        }

        /// <summary>
        /// Uploads files for the selected student and lesson with the flag false, then refreshes
        /// the status columns on success.
        /// </summary>
        private void btUploadStudentWork_Click(object sender, EventArgs e)
        {
            if (lbResults.SelectedIndices.Count == 0)
            {
                ShowStatus("No student selected");
                return;
            }

            pridelio.mobile.JSONStudent usr = (pridelio.mobile.JSONStudent)((List<object>)lbResults.SelectedItems[0].Tag)[0];
            if (cbResultsLesson.SelectedItem == null)
            {
                ShowStatus("No lesson selected");
                return;
            }
            pridelio.mobile.JSONLesson l = (pridelio.mobile.JSONLesson)((myListBoxItem)cbResultsLesson.SelectedItem).Tag;

            ShowStatus("Requesting upload of student files");
            // The flag is false here and true in btCompleteStudentWork_Click, the only difference
            // between the two handlers.
            pridelio.mobile.JSONUploadCompleteResponse r = comms.UploadLessonFiles(l.lessonId, usr.id, false);

            if (r != null)
            {
                if (r.errorCode == 0)
                {
                    // The refresh reads the still-selected lesson from cbResultsLesson and
                    // rewrites the status columns of every row.
                    cbResultsLesson_SelectionChangeCommitted(null, null);
                }
                ShowStatus(r.errorCode == 0 ? "OK" : r.errorMessage);
            }
            else
            {
                ShowStatus("No response from server");
            }
        }

        /// <summary>
        /// Same flow as btUploadStudentWork_Click, but it passes true.
        /// </summary>
        private void btCompleteStudentWork_Click(object sender, EventArgs e)
        {
            if (lbResults.SelectedIndices.Count == 0)
            {
                ShowStatus("No student selected");
                return;
            }

            pridelio.mobile.JSONStudent usr = (pridelio.mobile.JSONStudent)((List<object>)lbResults.SelectedItems[0].Tag)[0];
            if (cbResultsLesson.SelectedItem == null)
            {
                ShowStatus("No lesson selected");
                return;
            }
            pridelio.mobile.JSONLesson l = (pridelio.mobile.JSONLesson)((myListBoxItem)cbResultsLesson.SelectedItem).Tag;

            ShowStatus("Requesting computation of student upload complete");
            // Same call with the flag set to true.
            pridelio.mobile.JSONUploadCompleteResponse r = comms.UploadLessonFiles(l.lessonId, usr.id, true);

            if (r != null)
            {
                if (r.errorCode == 0)
                {
                    cbResultsLesson_SelectionChangeCommitted(null, null);
                }
                ShowStatus(r.errorCode == 0 ? "OK" : r.errorMessage);
            }
            else
            {
                ShowStatus("No response from server");
            }
        }

        /// <summary>
        /// Marks the chosen lesson as reviewed for the selected student, then refreshes the status
        /// columns.
        /// </summary>
        private void btMarkReviewDone_Click(object sender, EventArgs e)
        {
            if (lbResults.SelectedIndices.Count == 0)
            {
                ShowStatus("No student selected");
                return;
            }

            pridelio.mobile.JSONStudent usr = (pridelio.mobile.JSONStudent)((List<object>)lbResults.SelectedItems[0].Tag)[0];
            if (cbResultsLesson.SelectedItem == null)
            {
                ShowStatus("No lesson selected");
                return;
            }
            pridelio.mobile.JSONLesson l = (pridelio.mobile.JSONLesson)((myListBoxItem)cbResultsLesson.SelectedItem).Tag;

            // Uses the student from index 0 of the row's Tag and the lesson from cbResultsLesson.
            // No status message is shown before this call.
            pridelio.mobile.JSONLessonReviewedResponse r = comms.MarkLessonReviewed(l.lessonId, usr.id);

            if (r != null)
            {
                if (r.errorCode == 0)
                {
                    // A successful review triggers the same status refresh as the upload handlers.
                    cbResultsLesson_SelectionChangeCommitted(null, null);
                }
                ShowStatus(r.errorCode == 0 ? "OK" : r.errorMessage);
            }
            else
            {
                ShowStatus("No response from server");
            }
        }
        #endregion
    }
}
