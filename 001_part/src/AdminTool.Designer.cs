// The designer halves of the three dialogs: their controls and layout.

public sealed partial class AboutForm
{
 private void InitializeComponent()
 {
  this.buttonOK = new System.Windows.Forms.Button();
  this.labelVer = new System.Windows.Forms.Label();
  this.labelCopyright = new System.Windows.Forms.Label();
  this.SuspendLayout();
  //
  // labelVer
  //
  this.labelVer.AutoSize = true;
  this.labelVer.Location = new System.Drawing.Point( 12, 15 );
  this.labelVer.Name = "labelVer";
  this.labelVer.TabIndex = 0;
  //
  // labelCopyright
  //
  this.labelCopyright.AutoSize = true;
  this.labelCopyright.Location = new System.Drawing.Point( 12, 40 );
  this.labelCopyright.Name = "labelCopyright";
  this.labelCopyright.TabIndex = 1;
  //
  // buttonOK
  //
  this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
  this.buttonOK.Location = new System.Drawing.Point( 118, 70 );
  this.buttonOK.Name = "buttonOK";
  this.buttonOK.Size = new System.Drawing.Size( 75, 23 );
  this.buttonOK.TabIndex = 2;
  this.buttonOK.Text = "OK";
  //
  // AboutForm
  //
  this.AcceptButton = this.buttonOK;
  this.CancelButton = this.buttonOK;
  this.ClientSize = new System.Drawing.Size( 312, 105 );
  this.Controls.Add( this.labelVer );
  this.Controls.Add( this.labelCopyright );
  this.Controls.Add( this.buttonOK );
  this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
  this.MaximizeBox = false;
  this.MinimizeBox = false;
  this.Name = "AboutForm";
  this.ShowInTaskbar = false;
  this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
  this.ResumeLayout( false );
  this.PerformLayout();
 }
}

public sealed partial class InputForm
{
 private void InitializeComponent()
 {
  this.labelPass = new System.Windows.Forms.Label();
  this.textPass = new System.Windows.Forms.TextBox();
  this.buttonOK = new System.Windows.Forms.Button();
  this.buttonCancel = new System.Windows.Forms.Button();
  this.SuspendLayout();
  //
  // labelPass
  //
  this.labelPass.AutoSize = true;
  this.labelPass.Location = new System.Drawing.Point( 12, 15 );
  this.labelPass.Name = "labelPass";
  this.labelPass.TabIndex = 0;
  this.labelPass.Text = "Password:";
  //
  // textPass
  //
  this.textPass.Location = new System.Drawing.Point( 90, 12 );
  this.textPass.Name = "textPass";
  this.textPass.PasswordChar = '*';
  this.textPass.Size = new System.Drawing.Size( 180, 20 );
  this.textPass.TabIndex = 1;
  //
  // buttonOK
  //
  this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
  this.buttonOK.Location = new System.Drawing.Point( 114, 45 );
  this.buttonOK.Name = "buttonOK";
  this.buttonOK.Size = new System.Drawing.Size( 75, 23 );
  this.buttonOK.TabIndex = 2;
  this.buttonOK.Text = "OK";
  //
  // buttonCancel
  //
  this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
  this.buttonCancel.Location = new System.Drawing.Point( 195, 45 );
  this.buttonCancel.Name = "buttonCancel";
  this.buttonCancel.Size = new System.Drawing.Size( 75, 23 );
  this.buttonCancel.TabIndex = 3;
  this.buttonCancel.Text = "Cancel";
  //
  // InputForm
  //
  this.AcceptButton = this.buttonOK;
  this.CancelButton = this.buttonCancel;
  this.ClientSize = new System.Drawing.Size( 284, 80 );
  this.Controls.Add( this.labelPass );
  this.Controls.Add( this.textPass );
  this.Controls.Add( this.buttonOK );
  this.Controls.Add( this.buttonCancel );
  this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
  this.MaximizeBox = false;
  this.MinimizeBox = false;
  this.Name = "InputForm";
  this.ShowInTaskbar = false;
  this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
  this.ResumeLayout( false );
  this.PerformLayout();
 }
}

public sealed partial class TextViewForm
{
 private void InitializeComponent()
 {
  this.textBox = new System.Windows.Forms.RichTextBox();
  this.SuspendLayout();
  //
  // textBox
  //
  this.textBox.Dock = System.Windows.Forms.DockStyle.Fill;
  this.textBox.Name = "textBox";
  this.textBox.ReadOnly = true;
  this.textBox.TabIndex = 0;
  //
  // TextViewForm
  //
  this.ClientSize = new System.Drawing.Size( 600, 400 );
  this.Controls.Add( this.textBox );
  this.Name = "TextViewForm";
  this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
  this.ResumeLayout( false );
 }
}
