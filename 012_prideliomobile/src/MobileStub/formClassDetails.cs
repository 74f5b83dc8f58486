using System;
using System.Windows.Forms;
using pridelio.mobile;

namespace MobileStub
{
	/// <summary>
	/// A class's title, description and dates. Dates are the server's UTC milliseconds; zero
	/// (a new class) starts today and ends a year later. The activation code is shown for the
	/// teacher to hand to the students.
	/// </summary>
	public class formClassDetails : Form
	{
		public string className;
		public string classDescription;
		public long classStartdate;
		public long classEnddate;

		public formClassDetails(string title, string description, long startDate, long endDate, string activationCode)
		{
			TextBox txtTitle = DialogLayout.Add(this, "Title:", new TextBox { Text = title });
			TextBox txtDescription = DialogLayout.Add(this, "Description:", new TextBox { Text = description, Multiline = true, Height = 60 });
			DateTimePicker dtStart = DialogLayout.Add(this, "Start date:", new DateTimePicker { Format = DateTimePickerFormat.Short });
			DateTimePicker dtEnd = DialogLayout.Add(this, "End date:", new DateTimePicker { Format = DateTimePickerFormat.Short });
			dtStart.Value = startDate > 0 ? MobileTool.ConvertJavaDate(startDate) : DateTime.Today;
			dtEnd.Value = endDate > 0 ? MobileTool.ConvertJavaDate(endDate) : DateTime.Today.AddYears(1);
			DialogLayout.Add(this, "Activation code:", new Label { Text = activationCode });
			DialogLayout.Buttons(this, "Class",
				DialogLayout.Button("OK", DialogResult.OK),
				DialogLayout.Button("Cancel", DialogResult.Cancel));
			FormClosing += delegate
			{
				className = txtTitle.Text;
				classDescription = txtDescription.Text;
				classStartdate = MobileTool.ConvertNetDate(dtStart.Value.Date);
				classEnddate = MobileTool.ConvertNetDate(dtEnd.Value.Date);
			};
		}
	}
}
