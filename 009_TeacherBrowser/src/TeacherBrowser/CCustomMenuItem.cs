/*
 * Extends the Windows Forms menu item with a public string field and two disposal methods, each of
 * which suppresses finalization before passing disposal to the base class.
 */
using System;
using System.Windows.Forms;
using Microsoft.Win32;
using System.Xml.XPath;


namespace TeacherBrowser
{
    public class CCustomMenuItem : MenuItem
    {
        public string Tag;
		
		#region IDisposable Members
		public void Dispose()
		{
			GC.SuppressFinalize(this);
			base.Dispose();
		}// Dispose()
		
		//~~-~-~-~-~~-~-~-~-~~-~-~-~~-~-~-~-~~-~-~-~-~~-~-~-~-~~-~-~-~-~-~~-~-~-~

		public void iq()
		{
			GC.SuppressFinalize(this);
			// Passing false takes the base class's finalizer-style path, which skips releasing
			// managed resources.
			Dispose(false);
		}// iq()

		//~~-~-~-~-~~-~-~-~-~~-~-~-~~-~-~-~-~~-~-~-~-~~-~-~-~-~~-~-~-~-~-~~-~-~-~
#endregion
		
		
		
    } // public class CCustomMenuItem : MenuItem

}
