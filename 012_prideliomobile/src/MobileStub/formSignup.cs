using System.Windows.Forms;

namespace MobileStub
{
	/// <summary>
	/// New account details. A teacher signs up with the activation code of the school.
	/// </summary>
	public class formSignup : Form
	{
		public string name;
		public string login;
		public string password;
		public string activationcode;
		public bool teacher;

		public formSignup()
		{
			TextBox txtName = DialogLayout.Add(this, "Name:", new TextBox());
			TextBox txtLogin = DialogLayout.Add(this, "Login (e-mail):", new TextBox());
			TextBox txtPassword = DialogLayout.Add(this, "Password:", new TextBox { PasswordChar = '*' });
			CheckBox chkTeacher = DialogLayout.Add(this, null, new CheckBox { Text = "I am a teacher" });
			TextBox txtCode = DialogLayout.Add(this, "Activation code:", new TextBox { Enabled = false });
			chkTeacher.CheckedChanged += delegate { txtCode.Enabled = chkTeacher.Checked; };
			DialogLayout.Buttons(this, "Sign up",
				DialogLayout.Button("OK", DialogResult.OK),
				DialogLayout.Button("Cancel", DialogResult.Cancel));
			FormClosing += delegate
			{
				name = txtName.Text;
				login = txtLogin.Text;
				password = txtPassword.Text;
				teacher = chkTeacher.Checked;
				activationcode = txtCode.Text;
			};
		}
	}
}
