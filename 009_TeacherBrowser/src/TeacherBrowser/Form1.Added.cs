namespace TeacherBrowser
{
	using System;
	using System.Globalization;
	using System.IO;
	using System.Windows.Forms;
	using NCommandList;
	using NSessionInformation;

	/// <summary>
	/// The main toolbar's buttons, each valued by its index in the toolbar less one.
	/// </summary>
	public enum CToolButton : short
	{
		r_SeparatorButton = -1,
		r_BackButton,
		r_ForwardButton,
		r_StopButton,
		r_RefreshButton,
		r_HomeButton,
		r_SearchButton,
		r_PrintButton,
		r_SeparatorTwoButton,
		r_SendButton,
		r_FollowButton,
		r_SettingsButton
	}

	public partial class Form1
	{
		/// <summary>
		/// Joins the classroom once the window shows: the group and its clients come from the
		/// command line (groupname=..., groupclients=a,b), and sessions arrive through the connection.
		/// </summary>
		private void Form1_Shown(object sender, System.EventArgs e)
		{
			WriteLog("Form1_Shown connecting to CMC");
			sessionClients = GetClientsFromCommandLine() as String[];
			extReceiver = new Form1.ExtAppReceiver(this);
			cmcConnection = new Pridelio.ExternalApplicationUtil.ExternalAppUtilConnection(extReceiver);
			cmcConnection.Start(GetGroupNameFromCommandLine(), sessionClients);
			GC.KeepAlive(this);
		}

		/// <summary>
		/// Sends the session's pop-up and toolbar settings to its students. A following session
		/// always blocks pop-ups and hides the toolbar.
		/// </summary>
		public void UpdateSessionSettings(Object aClassroom, Object aSession)
		{
			Boolean trueValue = true;
			CCommandList commandList = null;
			CSessionInformation session = null;
			int i;
			WriteLog("UpdateSessionSettings starts " + aSession);
			try
			{
				commandList = new CCommandList();
				for(i=0;i<sessionList.Count;i++)
				{
					session = GetSessionObject(i);
					if(session.GetClassroomObject().Equals(aClassroom) && session.GetSessionObject().Equals(aSession))
					{
						if(session.GetFollowPolicy() == trueValue)
						{
							commandList.AddCommand("SETBLOCKPOPUP=1"); //always block popup window
							commandList.AddCommand("SETSHOWTOOLBAR=0"); //no toolbar
						}
						else
						{
							commandList.AddCommand("SETBLOCKPOPUP", session.GetDenyPopUpWindow() ? "1" : "0");
							commandList.AddCommand("SETSHOWTOOLBAR", session.GetShowToolBar() ? "1" : "0");
						}
						SendCommandListToSession(commandList,aClassroom,aSession);
						break;
					}
				}
				commandList.Dispose();
			}
			catch(Exception ee)
			{
				MessageBox.Show(ee.ToString(),"System exception");
				WriteLog("UpdateSessionSettings exception: " + ee.ToString());
			}
			GC.KeepAlive(this);
		}

		/// <summary>
		/// The help file beside the program, in the language of the user interface.
		/// </summary>
		private String GetHelpFileName()
		{
			String retval = Path.Combine(Application.StartupPath, "TeacherBrowser_" + CultureInfo.CurrentUICulture.TwoLetterISOLanguageName + ".chm");
			GC.KeepAlive(this);
			return retval;
		}

		/// <summary>
		/// Lets the binary formatter make only what the classroom sends: a session's properties
		/// (Hashtable) and command lists (ArrayList) of strings and numbers. Any other type is refused.
		/// </summary>
		private sealed class ClassroomMessageBinder : System.Runtime.Serialization.SerializationBinder
		{
			private static readonly String[] sentTypes = { "System.Collections.Hashtable", "System.Collections.ArrayList" };

			public override Type BindToType(String assemblyName, String typeName)
			{
				if (Array.IndexOf(sentTypes, typeName) < 0)
					throw new System.Runtime.Serialization.SerializationException("Not a classroom message type: " + typeName);
				return typeof(Object).Assembly.GetType(typeName);
			}
		}
	}
}
