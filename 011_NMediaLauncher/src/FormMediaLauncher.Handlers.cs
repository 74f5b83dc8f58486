namespace NMediaLauncher{
	public partial class FormMediaLauncher{

		/// <summary>
		/// Confirms the chosen media: subscribers get its executable, command line and arguments,
		/// before Close, as with exit.
		/// </summary>
		private void pictureBoxConfirm_Click(object sender, System.EventArgs e){
			raise_ReturnMediaSelection(iMediaExecutable, iCommandline, iCmdarguments);
			this.Close();
		}

		/// <summary>
		/// Hands the chosen media on for a preview; the launcher stays open for the final choice.
		/// </summary>
		private void pictureBoxPreview_Click(object sender, System.EventArgs e){
			raise_ReturnPreviewSelection(iMediaExecutable, iCommandline, iCmdarguments);
		}

		/// <summary>
		/// Returns to the main menu, where nothing is chosen yet: exit instead of back, and no
		/// confirm or preview.
		/// </summary>
		private void pictureBoxBack_Click(object sender, System.EventArgs e){
			panelActivityMenu.Visible = false;
			panelMainMenu.Visible = true;
			pictureBoxConfirm.Visible = false;
			pictureBoxPreview.Visible = false;
			SetExitButton(true);
		}
	}
}
