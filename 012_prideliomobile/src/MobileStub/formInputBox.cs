using System.Windows.Forms;

namespace MobileStub
{
	/// <summary>
	/// Asks for one line of text under the given title and prompt.
	/// </summary>
	public class formInputBox : Form
	{
		TextBox txtValue;

		public formInputBox(string title, string prompt, string value)
		{
			DialogLayout.Add(this, null, new Label { Text = prompt });
			txtValue = DialogLayout.Add(this, null, new TextBox { Text = value });
			DialogLayout.Buttons(this, title,
				DialogLayout.Button("OK", DialogResult.OK),
				DialogLayout.Button("Cancel", DialogResult.Cancel));
		}

		public string Value
		{
			get { return txtValue.Text; }
		}
	}
}
