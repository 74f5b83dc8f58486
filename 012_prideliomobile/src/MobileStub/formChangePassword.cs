using System.Windows.Forms;

namespace MobileStub
{
	/// <summary>
	/// Asks for the current and the new password.
	/// </summary>
	public class formChangePassword : Form
	{
		public string passwdCurrent;
		public string passwdNew;

		public formChangePassword()
		{
			TextBox txtCurrent = DialogLayout.Add(this, "Current password:", new TextBox { PasswordChar = '*' });
			TextBox txtNew = DialogLayout.Add(this, "New password:", new TextBox { PasswordChar = '*' });
			DialogLayout.Buttons(this, "Change password",
				DialogLayout.Button("OK", DialogResult.OK),
				DialogLayout.Button("Cancel", DialogResult.Cancel));
			FormClosing += delegate
			{
				passwdCurrent = txtCurrent.Text;
				passwdNew = txtNew.Text;
			};
		}
	}
}
