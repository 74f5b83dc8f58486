/*
 * Runs StreamSettingsForm as the main window and shows the message of any exception escaping the
 * message loop in a dialog.
 */
using System;
using System.Windows.Forms;
using AsfStream;

namespace AsfStreamTester2
{
	class FormLauncher
	{
		/// <summary>
		/// Windows Forms needs its UI thread in a single-threaded apartment.
		/// </summary>
		[STAThread]
		static void Main(string[] args)
		{
			try 
			{
				StreamSettingsForm form = new StreamSettingsForm();
				Application.Run(form);
				
			} 
			catch (Exception ex)
			{
				MessageBox.Show(ex.Message, "Capture Error");
			}
		}
	}
}
