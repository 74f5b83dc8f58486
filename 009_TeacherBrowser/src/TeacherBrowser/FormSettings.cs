/*
 * Builds a modal settings dialog with three check boxes: block pop-ups, show the student toolbar,
 * and hide javascript errors, which starts out checked. Save and Close set DialogResult to OK or
 * Cancel, so ShowDialog returns which one was pressed without any click handler. The check boxes
 * are public, and the form saves nothing itself, so the caller reads them after an OK result.
 */
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Resources;

namespace TeacherBrowser
{
	/// <summary>
	/// Summary description for FormSettings.
	/// </summary>
	public class FormSettings : System.Windows.Forms.Form
	{
        #region Variables
        public System.Windows.Forms.GroupBox groupBoxPopUp;
        public System.Windows.Forms.GroupBox groupBoxToolBar;
        public System.Windows.Forms.Button buttonSave;
        public System.Windows.Forms.Button buttonClose;
        public System.Windows.Forms.CheckBox checkBoxPopUp;
        public System.Windows.Forms.CheckBox checkBoxToolbar;
        public System.Windows.Forms.GroupBox groupBoxSuppressError;
        public System.Windows.Forms.CheckBox checkBoxSuppressError;
        private System.ComponentModel.Container components = null;
        #endregion

        #region Constructor
        public FormSettings()
		{
			//
			// Required for Windows Form Designer support
			//
			try
            {
                InitializeComponent();
            }
            catch
            {
                // If InitializeComponent throws, the form is disposed and the constructor still
                // returns.
                Dispose();
            }
        }
        #endregion

        #region Dispose
        [System.Runtime.ExceptionServices.HandleProcessCorruptedStateExceptions]
        protected override void Dispose( bool disposing )
		{
			if ( disposing )
			{
				try { if (components != null) components.Dispose(); }
				finally { base.Dispose( disposing ); }
			}
			else
				base.Dispose( disposing );
        }
        #endregion

        #region Form initialization
        private void InitializeComponent()
        {
            this.groupBoxPopUp = new System.Windows.Forms.GroupBox();
            this.checkBoxPopUp = new System.Windows.Forms.CheckBox();
            this.groupBoxToolBar = new System.Windows.Forms.GroupBox();
            this.checkBoxToolbar = new System.Windows.Forms.CheckBox();
            this.buttonSave = new System.Windows.Forms.Button();
            this.buttonClose = new System.Windows.Forms.Button();
            this.groupBoxSuppressError = new System.Windows.Forms.GroupBox();
            this.checkBoxSuppressError = new System.Windows.Forms.CheckBox();
            this.groupBoxPopUp.SuspendLayout();
            this.groupBoxToolBar.SuspendLayout();
            this.groupBoxSuppressError.SuspendLayout();
            this.SuspendLayout();
            this.groupBoxPopUp.Controls.Add(this.checkBoxPopUp);
            this.groupBoxPopUp.Location = new System.Drawing.Point(5, 4);
            this.groupBoxPopUp.Name = "groupBoxPopUp";
            this.groupBoxPopUp.Size = new System.Drawing.Size(313, 52);
            this.groupBoxPopUp.TabIndex = 0;
            this.groupBoxPopUp.TabStop = false;
            this.groupBoxPopUp.Text = "Student browser pop-up policy";
            this.checkBoxPopUp.Location = new System.Drawing.Point(5, 18);
            this.checkBoxPopUp.Name = "checkBoxPopUp";
            this.checkBoxPopUp.Size = new System.Drawing.Size(200, 24);
            this.checkBoxPopUp.TabIndex = 0;
            this.checkBoxPopUp.Text = "Block pop-up windows";
            this.groupBoxToolBar.Controls.Add(this.checkBoxToolbar);
            this.groupBoxToolBar.Location = new System.Drawing.Point(5, 64);
            this.groupBoxToolBar.Name = "groupBoxToolBar";
            this.groupBoxToolBar.Size = new System.Drawing.Size(313, 52);
            this.groupBoxToolBar.TabIndex = 1;
            this.groupBoxToolBar.TabStop = false;
            this.groupBoxToolBar.Text = "Student browser toolbar";
            this.checkBoxToolbar.Location = new System.Drawing.Point(5, 18);
            this.checkBoxToolbar.Name = "checkBoxToolbar";
            this.checkBoxToolbar.Size = new System.Drawing.Size(200, 24);
            this.checkBoxToolbar.TabIndex = 0;
            this.checkBoxToolbar.Text = "Show";
            this.buttonSave.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.buttonSave.Location = new System.Drawing.Point(162, 211);
            this.buttonSave.Name = "buttonSave";
            this.buttonSave.Size = new System.Drawing.Size(75, 23);
            this.buttonSave.TabIndex = 2;
            this.buttonSave.Text = "Save";
            this.buttonClose.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonClose.Location = new System.Drawing.Point(243, 211);
            this.buttonClose.Name = "buttonClose";
            this.buttonClose.Size = new System.Drawing.Size(75, 23);
            this.buttonClose.TabIndex = 3;
            this.buttonClose.Text = "Close";
            this.groupBoxSuppressError.Controls.Add(this.checkBoxSuppressError);
            this.groupBoxSuppressError.Location = new System.Drawing.Point(5, 122);
            this.groupBoxSuppressError.Name = "groupBoxSuppressError";
            this.groupBoxSuppressError.Size = new System.Drawing.Size(313, 52);
            this.groupBoxSuppressError.TabIndex = 1;
            this.groupBoxSuppressError.TabStop = false;
            this.groupBoxSuppressError.Text = "Hide javascript errors";
            this.checkBoxSuppressError.Checked = true;
            this.checkBoxSuppressError.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBoxSuppressError.Location = new System.Drawing.Point(5, 18);
            this.checkBoxSuppressError.Name = "checkBoxSuppressError";
            this.checkBoxSuppressError.Size = new System.Drawing.Size(200, 24);
            this.checkBoxSuppressError.TabIndex = 0;
            this.checkBoxSuppressError.Text = "Hide";
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(321, 236);
            this.ControlBox = false;
            this.Controls.Add(this.buttonClose);
            this.Controls.Add(this.buttonSave);
            this.Controls.Add(this.groupBoxSuppressError);
            this.Controls.Add(this.groupBoxToolBar);
            this.Controls.Add(this.groupBoxPopUp);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Name = "FormSettings";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Settings";
            this.groupBoxPopUp.ResumeLayout(false);
            this.groupBoxToolBar.ResumeLayout(false);
            this.groupBoxSuppressError.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        #endregion
    }
}
