using System.Windows.Forms;
using pridelio.mobile;

namespace MobileStub
{
	/// <summary>
	/// Shows the user's profile and collects the changed name, e-mail, address and phone.
	/// </summary>
	public class formProfileDetails : Form
	{
		public JSONChangeProfileRequest profile;

		public formProfileDetails(JSONUserProfile userProfile, int profileType)
		{
			JSONAddress address = userProfile.address ?? new JSONAddress();
			DialogLayout.Add(this, null, new Label { Height = 32, Text = userProfile.login + " ( " + MobileTool.GetVerbalProfileType(profileType) + " )\n"
				+ userProfile.schoolName + " " + userProfile.contractStatus });
			TextBox txtName = DialogLayout.Add(this, "Name:", new TextBox { Text = userProfile.name });
			TextBox txtEmail = DialogLayout.Add(this, "Contact e-mail:", new TextBox { Text = userProfile.contactEmail });
			TextBox txtStreet = DialogLayout.Add(this, "Street:", new TextBox { Text = address.street });
			TextBox txtCity = DialogLayout.Add(this, "City:", new TextBox { Text = address.city });
			TextBox txtPostCode = DialogLayout.Add(this, "Post code:", new TextBox { Text = address.postCode });
			TextBox txtState = DialogLayout.Add(this, "State:", new TextBox { Text = address.stateId });
			TextBox txtPhone = DialogLayout.Add(this, "Phone:", new TextBox { Text = userProfile.phone != null ? userProfile.phone.number : null });
			DialogLayout.Buttons(this, "Profile",
				DialogLayout.Button("OK", DialogResult.OK),
				DialogLayout.Button("Cancel", DialogResult.Cancel));
			FormClosing += delegate
			{
				profile = new JSONChangeProfileRequest();
				profile.name = txtName.Text;
				profile.contactEmail = txtEmail.Text;
				profile.address = new JSONAddress { street = txtStreet.Text, city = txtCity.Text, postCode = txtPostCode.Text, stateId = txtState.Text };
				profile.phone = new JSONPhone { number = txtPhone.Text };
			};
		}
	}
}
