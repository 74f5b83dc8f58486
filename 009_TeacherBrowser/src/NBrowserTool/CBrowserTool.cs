/*
 * Converts six Scandinavian letters to and from ampersand macros and appends timestamped lines to
 * a log file named in the registry. A line is written only when the caller passes true or an
 * enabled BooleanSwitch. The registry key must also exist, with a CreateBrowserLog value that
 * names a non-empty path.
 */
using System;
using System.Runtime.InteropServices;

namespace NBrowserTool
{
	public class CBrowserTool : IDisposable
	{
		public CBrowserTool()
		{
			// A BooleanSwitch takes its value from the application's configuration and is off when
			// no entry for its name is present.
			this.switchWriteTraceToFile = new System.Diagnostics.BooleanSwitch("WriteTraceToFile", "Write log to text file");
		}
		
		private void Dispose_m()
		{
		}
		
		/// <summary>
		/// replace specific strings with scandic letters
		/// </summary>
		public string AddScandicLetters(string aMessage)
		{
			// (macro)&Sfa -> ä
			aMessage = aMessage.Replace("&Sfa", "ä");
			// (macro)&SfA -> Ä
			aMessage = aMessage.Replace("&SfA", "Ä");
			// (macro)&Sfo -> ö
			aMessage = aMessage.Replace("&Sfo", "ö");
			// (macro)&SfO -> Ö
			aMessage = aMessage.Replace("&SfO", "Ö");
			// (macro)&Sso -> å
			aMessage = aMessage.Replace("&Sso", "å");
			// (macro)&SsO -> Å
			aMessage = aMessage.Replace("&SsO", "Å");
			System.GC.KeepAlive(this);
			// Each Replace is case-sensitive, so lower- and upper-case macros give distinct
			// letters; for example "&Sfaiti" comes back as "äiti".
			return aMessage;
		}
		
		/// <summary>
		/// replace specific scandic letters with strings
		/// </summary>
		public string RemoveScandicLetters(string aMessage)
		{
			// ä -> (macro)&Sfa
			aMessage = aMessage.Replace("ä", "&Sfa");
			// Ä -> (macro)&SfA
			aMessage = aMessage.Replace("Ä", "&SfA");
			// ö -> (macro)&Sfo
			aMessage = aMessage.Replace("ö", "&Sfo");
			// Ö -> (macro)&SfO
			aMessage = aMessage.Replace("Ö", "&SfO");
			// å -> (macro)&Sso
			aMessage = aMessage.Replace("å", "&Sso");
			// Å -> (macro)&SsO
			aMessage = aMessage.Replace("Å", "&SsO");
			System.GC.KeepAlive(this);
			// This reverses AddScandicLetters: "Äiti" becomes "&SfAiti", and passing that back
			// through AddScandicLetters restores "Äiti".
			return aMessage;
		}
		
		/// <summary>
		/// enclose WriteLineToTraceLog (BooleanSwitch -> Boolean)
		/// </summary>
		public void WriteLineTraceLog(System.Diagnostics.BooleanSwitch logSwitch, string lineToWrite)
		{
			// Enabled is read at the moment of each call, so a switch changed later applies from
			// the next message on.
			this.WriteLineToTraceLog(logSwitch.Enabled, lineToWrite);
			System.GC.KeepAlive(this);
		}
		
		/// <summary>
		/// allows switchEnable to be controlled explicitly
		/// </summary>
		public void WriteLineToTraceLog([MarshalAs(UnmanagedType.U1)] bool switchEnabled, string messageToWrite)
		{
			if (switchEnabled)
			{
				Microsoft.Win32.RegistryKey browserControlRegistryKey = null;
				string browserLogName = "";
				// The key is opened read-only, and a missing key yields null, so the message is
				// dropped without error.
				browserControlRegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(CMCCommon.CMCCommonDefs.GetSharedComponentsRegistryRoot() + "\\Browser Control", false);
				if (browserControlRegistryKey != null)
				{
					browserLogName = "";
					if (browserControlRegistryKey.GetValue("CreateBrowserLog") != null)
					{
						// The cast needs a string value; a registry value of another type would
						// throw InvalidCastException here.
						browserLogName = ((string)browserControlRegistryKey.GetValue("CreateBrowserLog"));
					}
					if (browserLogName.Length > 0)
					{
						// Create log file if not already exists
						if (!System.IO.File.Exists(browserLogName))
						{
							// The header line is written only when the file does not exist yet, so
							// it appears once at the top.
							System.IO.StreamWriter swCreateName = System.IO.File.CreateText(browserLogName);
							try
							{
								swCreateName.WriteLine("Browser log file");
							}
							finally
							{
								if (swCreateName != null)
								{
									System.IDisposable disposable = swCreateName as System.IDisposable;
									if (disposable != null)
									{
										disposable.Dispose();
									}
								}
							}
						}
						// The file is opened and closed again for every message, so each line is
						// written out before the method returns.
						System.IO.StreamWriter swAppendName = System.IO.File.AppendText(browserLogName);
						try
						{
							DateTime currentTime = new DateTime();
							currentTime = System.DateTime.Now;
							string currentTimeString = currentTime.ToString();
							// Each line is the local time in the current culture's default format,
							// then ": ", then the message.
							swAppendName.WriteLine(currentTimeString + ": " + messageToWrite);
						}
						finally
						{
							if (swAppendName != null)
							{
								System.IDisposable disposable = swAppendName as System.IDisposable;
								if (disposable != null)
								{
									disposable.Dispose();
								}
							}
						}
					}
				}
			}
			System.GC.KeepAlive(this);
		}
		
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool A_0)
		{
			if (A_0)
			{
				this.Dispose_m();
			}
		}
		
		/// <summary>
		/// If true we write log to text file
		/// </summary>
		private System.Diagnostics.BooleanSwitch switchWriteTraceToFile;
		public void Dispose()
		{
			this.Dispose(true);
			System.GC.SuppressFinalize(this);
			System.GC.KeepAlive(this);
		}
	}
}
