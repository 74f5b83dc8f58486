using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Resources;

namespace TeacherBrowser
{
	/// <summary>
	/// Summary description for FormAbout.
	/// </summary>
	public class FormAbout : System.Windows.Forms.Form
	{
        #region Variables
        public System.Windows.Forms.Button buttonOk;
        public System.Windows.Forms.Label labelProductInformation;
        public System.Windows.Forms.Label labelCopyright;
        public System.Windows.Forms.Label labelTrademark;

        private System.ComponentModel.Container components = null;
        #endregion

        #region Constructor
        public FormAbout()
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
                // The exception is swallowed, so the caller still gets a form object, but it is
                // already disposed.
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
				// The finally block makes sure base disposal runs even if disposing the container
				// throws.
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
            System.Resources.ResourceManager resources = null;
            resources = new System.Resources.ResourceManager(this.GetType());
            this.buttonOk = new System.Windows.Forms.Button();
            this.labelProductInformation = new System.Windows.Forms.Label();
            this.labelCopyright = new System.Windows.Forms.Label();
            this.labelTrademark = new System.Windows.Forms.Label();
            this.SuspendLayout();
            this.buttonOk.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.buttonOk.Location = new System.Drawing.Point(275, 224);
            this.buttonOk.Name = "buttonOk";
            this.buttonOk.TabIndex = 3;
            this.buttonOk.Text = "Ok";
            this.buttonOk.Click += new System.EventHandler(this.buttonOk_Click);
            this.labelProductInformation.BackColor = System.Drawing.Color.Transparent;
            this.labelProductInformation.Location = new System.Drawing.Point(9, 77);
            this.labelProductInformation.Name = "labelProductInformation";
            this.labelProductInformation.Size = new System.Drawing.Size(328, 16);
            this.labelProductInformation.TabIndex = 5;
            this.labelCopyright.BackColor = System.Drawing.Color.Transparent;
            this.labelCopyright.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.0f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelCopyright.Location = new System.Drawing.Point(17, 159);
            this.labelCopyright.Name = "labelCopyright";
            this.labelCopyright.Size = new System.Drawing.Size(324, 16);
            this.labelCopyright.TabIndex = 6;
            this.labelCopyright.Text = "Copyright © PRIDELIO Corporation 2005-2006. All rights reserved.";
            this.labelCopyright.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.labelTrademark.BackColor = System.Drawing.Color.Transparent;
            this.labelTrademark.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.0f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.labelTrademark.Location = new System.Drawing.Point(29, 181);
            this.labelTrademark.Name = "labelTrademark";
            this.labelTrademark.Size = new System.Drawing.Size(300, 16);
            this.labelTrademark.TabIndex = 7;
            this.labelTrademark.Text = "PRIDELIO is a registered trademark of PRIDELIO Corporation.";
            this.labelTrademark.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
            this.ClientSize = new System.Drawing.Size(358, 254);
            this.ControlBox = false;
            this.Controls.Add(this.labelTrademark);
            this.Controls.Add(this.labelCopyright);
            this.Controls.Add(this.labelProductInformation);
            this.Controls.Add(this.buttonOk);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Name = "FormAbout";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "About PRIDELIO teacher browser";
            this.ResumeLayout(false);

        }
        #endregion

        #region User controls handlers
        private void buttonOk_Click(object sender, System.EventArgs e)
        {
            // With no border and no control box, this button is the only built-in way to close the
            // form.
            Close();
        }
        #endregion
    }
}
