using System;
using System.Runtime.InteropServices;

namespace NCommandList
{
	/// <summary>
	/// Holds command strings, each a command and its parameter in the form "command=parameter".
	/// </summary>
	public class CCommandList : IDisposable
	{
		public CCommandList()
		{
			this.commandList = new System.Collections.ArrayList();
		}
		
		private void Dispose_m()
		{
			this.commandList.Clear();
			System.IDisposable disposable = this.commandList as System.IDisposable;
			if (disposable != null)
			{
				disposable.Dispose();
			}
			// After disposal the list is null. The one-argument AddCommand then throws, the
			// two-argument one adds nothing, and ClearList returns -1.
			this.commandList = null;
			System.GC.SuppressFinalize(this);
		}
		
		/// <summary>
		/// Add command and its parameter to list
		/// </summary>
		public void AddCommand(string aCommandWithParameter)
		{
			this.commandList.Add(aCommandWithParameter);
			System.GC.KeepAlive(this);
		}
		
		/// <summary>
		/// Add command and its parameter to list
		/// </summary>
		public void AddCommand(string aCommand, string aParameter)
		{
			string commandWithParameter = null;
			commandWithParameter = "";
			// Example: ("open", "a.htm") stores "open=a.htm". Null parts become empty, so (null,
			// null) stores "=".
			commandWithParameter = commandWithParameter + aCommand + "=" + aParameter;
			if (this.commandList != null)
			{
				this.commandList.Add(commandWithParameter);
			}
			System.GC.KeepAlive(this);
		}
		
		/// <summary>
		/// Add command array list (commands and parameters specified in one string)
		/// </summary>
		public void AddCommandList(System.Collections.ArrayList aArrayList)
		{
			// Keeps the caller's instance instead of copying it, so later changes on either side
			// are shared.
			this.commandList = aArrayList;
		}
		
		/// <summary>
		/// Get array list (commands and parameters specified in one string)
		/// </summary>
		public System.Collections.ArrayList GetCommandList()
		{
			// Returns the internal list itself, not a copy.
			System.Collections.ArrayList returnArrayList = this.commandList;
			return returnArrayList;
		}
		
		/// <summary>
		/// Clears command list
		/// </summary>
		public int ClearList()
		{
			// Returns 0 on success and -1 on failure.
			int returnOK = -1;
			try
			{
				this.commandList.Clear();
				returnOK = 0;
			}
			catch (Exception)
			{
				returnOK = -1;
			}
			System.GC.KeepAlive(this);
			return returnOK;
		}
		
		protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool A_0)
		{
			if (A_0)
			{
				this.Dispose_m();
			}
		}
		
		private System.Collections.ArrayList commandList;
		
		public void Dispose()
		{
			this.Dispose(true);
			System.GC.SuppressFinalize(this);
			System.GC.KeepAlive(this);
		}
	}
}
