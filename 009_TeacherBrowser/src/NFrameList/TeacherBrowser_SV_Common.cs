/*
 * Keeps an ordered list of frame records, each built from a name, URL, post data, header, pDisp
 * object and completed flag, and defines a three-choice dialog for links that would open a new
 * window. CFrameList stores CFrame entries in an ArrayList: AddFrame looks a name up and either
 * replaces that entry through UpdateFrame or appends a new one, and the getters read entries back
 * by index. Nearly every member catches exceptions, shows them in a message box and returns a
 * marker value instead of throwing. FormPopUpDialog copies the chosen radio button onto its
 * Continue button's DialogResult, so the caller reads the choice from ShowDialog's return value.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Resources;
using Pridelio.ExternalApplicationUtil;

namespace NFrameList
{
    /////////////////////////////////////////////////////////////////////////////
    /// <summary>
    //  CFrameList	
    /// </summary>
    /////////////////////////////////////////////////////////////////////////////
    public class CFrameList : IDisposable
    {

        /// <summary>
        /// Holds CFrame objects in insertion order, and the indexes used by UpdateFrame and the
        /// getters are positions in it. ReleaseFrames sets it to null, so after disposal the
        /// guarded members show an exception and return their marker values.
        /// </summary>
        ArrayList frameList; 
        public CFrameList() 
        {
            frameList = new ArrayList();
        }
        /// <summary>
        /// Empties the list and drops the reference. It is called only from Dispose(true), so a
        /// disposed list cannot be reused.
        /// </summary>
        private void ReleaseFrames()

        {
            frameList.Clear();
            IDisposable disposable = frameList as IDisposable;
            if (disposable != null)
            {
                disposable.Dispose();
            }
            frameList = null;
            System.GC.SuppressFinalize(this);
        }
        /// <summary>
        /// Returns the number of stored frames as a short. If the list has been released, the
        /// exception is shown and -1 is returned.
        /// </summary>
        public short Count()
        {
            try
            {
                short count = (short) frameList.Count;
                System.GC.KeepAlive(this);
                return count;
            }
            catch(System.Exception exp) 
            {
                System.Windows.Forms.MessageBox.Show(exp.ToString(),"System exception");
            }				
            return -1; 

        }

        /// <summary>
        /// Adds a frame or replaces one with the same name, using string.CompareTo, which is
        /// culture- and case-sensitive. For example, if the list holds "left" and "main",
        /// AddFrame("main", ...) matches index 1 and calls UpdateFrame(1, ...), so Count stays 2.
        /// AddFrame("top", ...) finds no match and appends at index 2. The method returns 0 on
        /// success and -1 after showing an exception.
        /// </summary>
        public  short AddFrame(string aFrameName, string aFrameUrl, string aPostData, string aHeader, object pDisp, bool IsCompleted)
        {
            int i;
            short ret;
            bool found;
            CFrame pFrame =null;
            CFrame aFrame =null;
            System.Exception exp =null;

            try
            {
                found = false;
                if(Count() > 0)
                {
                    // Count() is evaluated on every pass. The loop returns at the first match, so
                    // only the first entry with that name is updated.
                    for(i=0; i<Count(); i++) 
                    {
                        pFrame = frameList[i] as CFrame;

                        if(pFrame.GetFrameName().ToString().CompareTo(aFrameName) ==0)
                        {
                            UpdateFrame((short)i, aFrameName, aFrameUrl, aPostData, aHeader, pDisp, IsCompleted);
                            found = true;
                            return 0;
                        }
                        else
                        {
                            continue;
                        }
                    }
                    // Reached only when no name matched, because a match returns from inside the
                    // loop.
                    if(!found)
                    {
                        aFrame = new CFrame(aFrameName, aFrameUrl, aPostData, aHeader, pDisp, IsCompleted);
                        this.frameList.Add(aFrame);

                        return 0;
                    }
                }
                else
                {
                    pFrame = new CFrame(aFrameName, aFrameUrl, aPostData, aHeader, pDisp, IsCompleted);
                    this.frameList.Add(pFrame);
                    return 0;
                }				

            }
            catch(System.Exception exp1) 
            {
                exp = exp1;
                System.Windows.Forms.MessageBox.Show(exp.ToString(),"System exception");
            }
            System.GC.KeepAlive(this);
            return -1; 
        }

        /// <summary>
        /// Swaps in a newly built CFrame instead of changing the existing object. A caller that
        /// already holds the old entry from GetFrameList keeps the old values. An index outside 0
        /// to Count-1 makes ArrayList throw, which is shown and returns -1.
        /// </summary>
        public  short UpdateFrame(short aIndex, string aFrameName, string aFrameUrl, string aPostData, string aHeader, object pDisp, bool IsCompleted)
        {
            CFrame pFrame = null;
            System.Exception exp = null;
            try
            {
                pFrame = new CFrame(aFrameName, aFrameUrl, aPostData, aHeader, pDisp, IsCompleted);
                this.frameList[aIndex] = pFrame;
                return 0;
            }
            catch(System.Exception exp1) 
            {
                exp = exp1;
                System.Windows.Forms.MessageBox.Show(exp.ToString(),"System exception");
            }

            return -1; 
        }



        /// <summary>
        /// Unlike UpdateFrame, this changes only the URL, and it does so on the existing CFrame
        /// object in place. All other fields stay as they were.
        /// </summary>
        public  short UpdateFrameURL(short aIndex, string aFrameUrl)
        {
            CFrame pFrame = null;
            System.Exception exp = null;
            try
            {
                pFrame = frameList[aIndex] as CFrame;
                pFrame.SetFrameUrl(aFrameUrl);
                return 0;
            }
            catch(System.Exception exp1) 
            {
                exp = exp1;
                System.Windows.Forms.MessageBox.Show(exp.ToString(),"System exception");
            }

            return -1; 
        }



        /// <summary>
        /// Removes every entry but keeps the list usable afterwards, unlike Dispose.
        /// </summary>
        public  short ClearList()
        {
            System.Exception exp = null;
            try
            {
                frameList.Clear();
                return 0;
            }
            catch(System.Exception exp1) 
            {
                exp = exp1;
                System.Windows.Forms.MessageBox.Show(exp.ToString(),"System exception");
            }

            return -1; 
        }



        /// <summary>
        /// On a bad index or a released list, this shows the exception and returns the string "-1"
        /// instead of a name. The URL, header and post-data getters below follow the same pattern.
        /// </summary>
        public  String GetFrameName(int aIndex)
        {
            String aString ;
            System.Exception exp = null;
            try
            {

                aString = (frameList[aIndex] as CFrame).GetFrameName();
                System.GC.KeepAlive(this);
                return aString;
            }
            catch(System.Exception exp1) 
            {
                exp = exp1;
                System.Windows.Forms.MessageBox.Show(exp.ToString(),"System exception");
            }
            return "-1"; 
        }

        public  String GetFrameURL(int aIndex)
        {
            String aString;
            System.Exception exp =null;
            try
            {
                aString =(frameList[aIndex] as CFrame).GetFrameUrl();
                System.GC.KeepAlive(this);
                return aString;
            }
            catch(System.Exception exp1) 
            {
                exp = exp1;
                System.Windows.Forms.MessageBox.Show(exp.ToString(),"System exception");
            }
            return "-1"; 
        }

        public  String GetFrameHeader(int aIndex)
        {
            String aString;
            System.Exception exp =null;
            try
            {
                aString =(frameList[aIndex] as CFrame).GetFrameHeader();
                System.GC.KeepAlive(this);
                return aString;
            }
            catch(System.Exception exp1) 
            {
                exp = exp1;
                System.Windows.Forms.MessageBox.Show(exp.ToString(),"System exception");
            }
            return "-1"; 
        }

        public  String GetFramePostData(int aIndex)
        {
            String aString;
            System.Exception exp =null;
            try
            {
                aString =(frameList[aIndex] as CFrame).GetFramePostData();
                System.GC.KeepAlive(this);
                return aString;
            }
            catch(System.Exception exp1) 
            {
                exp = exp1;
                System.Windows.Forms.MessageBox.Show(exp.ToString(),"System exception");
            }
            return "-1"; 
        }

        /// <summary>
        /// On failure this returns the string "-1" as an object, not null. Callers cannot assume
        /// the result is the stored pDisp.
        /// </summary>
        public  object GetFrameDisp(int aIndex)
        {
            object disp;
            System.Exception exp = null;
            try
            {
                disp = (frameList[aIndex] as CFrame).GetFramepDisp();
                System.GC.KeepAlive(this);
                return disp;
            }
            catch(System.Exception exp1) 
            {
                exp = exp1;
                System.Windows.Forms.MessageBox.Show(exp.ToString(),"System exception");
            }
            return "-1"; 
        }

        /// <summary>
        /// On failure this returns true, so an unreadable index reports as completed.
        /// </summary>
        public  bool GetFrameCompletedStatus(int aIndex)
        {
            bool aResult;
            System.Exception exp = null;
            try
            {
                aResult = (frameList[aIndex] as CFrame).GetCompletedStatus();
                System.GC.KeepAlive(this);
                return aResult;
            }
            catch(System.Exception exp1) 
            {
                exp = exp1;
                System.Windows.Forms.MessageBox.Show(exp.ToString(),"System exception");
            }
            return true; 
        } 

        /// <summary>
        /// Returns the live internal ArrayList, not a copy. Changes made through it act directly on
        /// this list, and after Dispose the result is null.
        /// </summary>
        public ArrayList GetFrameList()
        {
            return this.frameList;
        }

        /// <summary>
        /// Returns false at the first entry not marked completed, and returns true for an empty
        /// list. Unlike the other members it has no try/catch. A released list, or an entry that is
        /// not a CFrame (so the as-cast yields null), throws to the caller.
        /// </summary>
        public bool HasAllFramesCompleted()
        {
            int i;
            CFrame pFrame=null;
            pFrame = null;
            for(i=0; i<frameList.Count; i++)
            {
                pFrame = frameList[i] as CFrame;

                if(!pFrame.GetCompletedStatus())
                {
                    return false;
                }
            }
            System.GC.KeepAlive(this);
            return true;
        }
              
        /// <summary>
        /// The class defines no finalizer, so only Dispose() reaches this, and it always passes
        /// true.
        /// </summary>
        protected virtual void Dispose(bool disposing) 
        {
            if (disposing)
            {
                this.ReleaseFrames();
            }
        }


        #region IDisposable Members

        /// <summary>
        /// A second call throws NullReferenceException, because ReleaseFrames calls Clear on a
        /// frameList that is already null.
        /// </summary>
        public void Dispose()
        {
            this.Dispose(true);
            System.GC.SuppressFinalize(this);
            System.GC.KeepAlive(this);
        }
        #endregion
    }

}

namespace TeacherBrowser
{
    // popup window dialog
    
	public class FormPopUpDialog : System.Windows.Forms.Form
    {
        public System.Windows.Forms.RadioButton radioButtonOpenExisting;
        public System.Windows.Forms.RadioButton radioButtonCancel;
        public System.Windows.Forms.RadioButton radioButtonOpenNewWindow;
        public System.Windows.Forms.Button buttonContinue;
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// If InitializeComponent throws, flag stays false. The finally block then disposes the
        /// half-built form before the exception propagates.
        /// </summary>
        public FormPopUpDialog()
        {
            bool flag = false;
            try
            {
                this.InitializeComponent();
                flag = true;
            }
            finally
            {
                if (!flag)
                {
                    base.Dispose(true);
                }
            }
        }

        /// <summary>
        /// Disposes the designer component container when one exists. It is called only from
        /// Dispose(true).
        /// </summary>
        private void ReleaseComponents()

        {
            if (this.components != null)
            {
                IDisposable disposable = this.components;
                if (disposable != null)
                {
                    disposable.Dispose();
                }
            }
            System.GC.KeepAlive(this);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.radioButtonOpenExisting = new System.Windows.Forms.RadioButton();
            this.radioButtonCancel = new System.Windows.Forms.RadioButton();
            this.radioButtonOpenNewWindow = new System.Windows.Forms.RadioButton();
            this.buttonContinue = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // radioButtonOpenExisting
            // 
            this.radioButtonOpenExisting.Checked = true;
            this.radioButtonOpenExisting.Location = new System.Drawing.Point(20, 16);
            this.radioButtonOpenExisting.Name = "radioButtonOpenExisting";
            this.radioButtonOpenExisting.Size = new System.Drawing.Size(240, 48);
            this.radioButtonOpenExisting.TabIndex = 0;
            this.radioButtonOpenExisting.TabStop = true;
            this.radioButtonOpenExisting.Text = "Open in the existing window. In the follow mode the new window will be shown to t" +
                "he students.";
            this.radioButtonOpenExisting.Click += new System.EventHandler(this.radioButtonOpenExisting_Click);
            // 
            // radioButtonCancel
            // 
            this.radioButtonCancel.Location = new System.Drawing.Point(20, 72);
            this.radioButtonCancel.Name = "radioButtonCancel";
            this.radioButtonCancel.Size = new System.Drawing.Size(240, 32);
            this.radioButtonCancel.TabIndex = 1;
            this.radioButtonCancel.Text = "Cancel.";
            this.radioButtonCancel.Click += new System.EventHandler(this.radioButtonCancel_Click);
            // 
            // radioButtonOpenNewWindow
            // 
            this.radioButtonOpenNewWindow.Location = new System.Drawing.Point(20, 112);
            this.radioButtonOpenNewWindow.Name = "radioButtonOpenNewWindow";
            this.radioButtonOpenNewWindow.Size = new System.Drawing.Size(240, 40);
            this.radioButtonOpenNewWindow.TabIndex = 2;
            this.radioButtonOpenNewWindow.Text = "Open in a new window. In the follow mode the new window will not be shown to the " +
                "students.";
            this.radioButtonOpenNewWindow.Click += new System.EventHandler(this.radioButtonOpenNewWindow_Click);
            // 
            // buttonContinue
            // 
            this.buttonContinue.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.buttonContinue.Location = new System.Drawing.Point(90, 168);
            this.buttonContinue.Name = "buttonContinue";
            this.buttonContinue.Size = new System.Drawing.Size(100, 23);
            this.buttonContinue.TabIndex = 3;
            this.buttonContinue.Text = "Continue";
            // 
            // FormPopUpDialog
            // 
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(272, 198);
            this.Controls.Add(this.buttonContinue);
            this.Controls.Add(this.radioButtonOpenNewWindow);
            this.Controls.Add(this.radioButtonCancel);
            this.Controls.Add(this.radioButtonOpenExisting);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormPopUpDialog";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "This link will open a new window";
            this.ResumeLayout(false);
        }
        #endregion

        /// <summary>
        /// Clicking Continue closes the modal form and makes ShowDialog return the button's
        /// DialogResult. OK means open in the existing window. It is also the initial value,
        /// because this radio button starts checked and the designer sets the button to OK.
        /// </summary>
        private void radioButtonOpenExisting_Click(object sender, System.EventArgs e)
        {

            buttonContinue.DialogResult = DialogResult.OK;
            System.GC.KeepAlive(this);

        }

        /// <summary>
        /// Cancel tells the caller not to open the link at all.
        /// </summary>
        private void radioButtonCancel_Click(object sender, System.EventArgs e)
        {
            buttonContinue.DialogResult = DialogResult.Cancel;
            System.GC.KeepAlive(this);

        }

        /// <summary>
        /// Ignore is the value that signals opening the link in a new window.
        /// </summary>
        private void radioButtonOpenNewWindow_Click(object sender, System.EventArgs e)
        {
            buttonContinue.DialogResult = DialogResult.Ignore;
            System.GC.KeepAlive(this);


        }

        /// <summary>
        /// Components are released first. The finally block makes sure the base form is disposed
        /// even if that release throws.
        /// </summary>
        [System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions]
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                try
                {
                    this.ReleaseComponents();
                }
                finally
                {
                    base.Dispose(true);
                }
            }
            else
            {
                base.Dispose(false);
            }
        }

    }
}
