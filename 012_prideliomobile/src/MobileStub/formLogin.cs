using System.Windows.Forms;

namespace MobileStub
{
	/// <summary>
	/// Asks for the login and password. OK logs in, Retry opens the sign-up form, Ignore the
	/// password reset and Cancel quits; formMain writes login errors into lblStatus.
	/// </summary>
	public class formLogin : Form
	{
		TextBox txtUsername;
		TextBox txtPassword;
		public Label lblStatus;

		public formLogin()
		{
			txtUsername = DialogLayout.Add(this, "Login (e-mail):", new TextBox());
			txtPassword = DialogLayout.Add(this, "Password:", new TextBox { PasswordChar = '*' });
			lblStatus = DialogLayout.Add(this, null, new Label { Height = 32 });
			DialogLayout.Buttons(this, "Login",
				DialogLayout.Button("Login", DialogResult.OK),
				DialogLayout.Button("Sign up", DialogResult.Retry),
				DialogLayout.Button("Reset password", DialogResult.Ignore),
				DialogLayout.Button("Quit", DialogResult.Cancel));
		}

		public string Username
		{
			get { return txtUsername.Text; }
			set { txtUsername.Text = value; }
		}

		public string Password
		{
			get { return txtPassword.Text; }
			set { txtPassword.Text = value; }
		}
	}
}
