using System.Collections.Generic;
using System.Windows.Forms;
using pridelio.mobile;

namespace MobileStub
{
	/// <summary>
	/// Lets a user with several profiles pick the one to work with.
	/// </summary>
	public class formProfileSelect : Form
	{
		public JSONProfile selectedProfile;

		public formProfileSelect(List<JSONProfile> profiles)
		{
			ListBox lstProfiles = DialogLayout.Add(this, null, new ListBox { Height = 120 });
			lstProfiles.Items.AddRange(profiles.ToArray());
			lstProfiles.SelectedIndex = 0;
			DialogLayout.Buttons(this, "Select profile",
				DialogLayout.Button("OK", DialogResult.OK),
				DialogLayout.Button("Cancel", DialogResult.Cancel));
			FormClosing += delegate { selectedProfile = (JSONProfile)lstProfiles.SelectedItem; };
		}
	}
}
