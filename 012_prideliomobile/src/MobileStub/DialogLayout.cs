using System;
using System.Drawing;
using System.Windows.Forms;

namespace MobileStub
{
	/// <summary>
	/// Lays out the small dialogs of formMain: captioned controls one under another, then a row of
	/// buttons that close the dialog with their DialogResult.
	/// </summary>
	static class DialogLayout
	{
		public static T Add<T>(Form form, string caption, T control) where T : Control
		{
			int top = 12;
			foreach (Control c in form.Controls)
				top = Math.Max(top, c.Bottom + 6);
			int left = caption == null ? 12 : 130;
			if (caption != null)
				form.Controls.Add(new Label { Text = caption, AutoSize = true, Location = new Point(12, top + 3) });
			control.SetBounds(left, top, 400 - left, control.Height);
			form.Controls.Add(control);
			return control;
		}

		public static void Buttons(Form form, string title, params Button[] buttons)
		{
			int top = 12;
			foreach (Control c in form.Controls)
				top = Math.Max(top, c.Bottom + 12);
			int left = 400;
			for (int i = buttons.Length - 1; i >= 0; i--)
			{
				left -= buttons[i].Width;
				buttons[i].Location = new Point(left, top);
				left -= 6;
				if (buttons[i].DialogResult == DialogResult.OK)
					form.AcceptButton = buttons[i];
				if (buttons[i].DialogResult == DialogResult.Cancel)
					form.CancelButton = buttons[i];
			}
			form.Controls.AddRange(buttons);
			form.Text = title;
			form.ClientSize = new Size(412, top + 35);
			form.FormBorderStyle = FormBorderStyle.FixedDialog;
			form.MaximizeBox = false;
			form.MinimizeBox = false;
			form.ShowInTaskbar = false;
			form.StartPosition = FormStartPosition.CenterParent;
		}

		public static Button Button(string text, DialogResult result)
		{
			Button button = new Button { Text = text, DialogResult = result };
			button.Width = Math.Max(75, TextRenderer.MeasureText(text, button.Font).Width + 16);
			return button;
		}
	}
}
