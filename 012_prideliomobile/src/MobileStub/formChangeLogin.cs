using System.Windows.Forms;

namespace MobileStub
{
	/// <summary>
	/// Asks for the new login e-mail and the password that confirms it.
	/// </summary>
	public class formChangeLogin : Form
	{
		public string newLoginEmail;
		public string password;

		public formChangeLogin()
		{
			TextBox txtLogin = DialogLayout.Add(this, "New login (e-mail):", new TextBox());
			TextBox txtPassword = DialogLayout.Add(this, "Password:", new TextBox { PasswordChar = '*' });
			DialogLayout.Buttons(this, "Change login",
				DialogLayout.Button("OK", DialogResult.OK),
				DialogLayout.Button("Cancel", DialogResult.Cancel));
			FormClosing += delegate
			{
				newLoginEmail = txtLogin.Text;
				password = txtPassword.Text;
			};
		}
	}
}
