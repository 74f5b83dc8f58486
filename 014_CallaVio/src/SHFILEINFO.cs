using System;
using System.Runtime.InteropServices;

namespace CallaVio {
	/// <summary>
	/// Mapping for WinAPI Shell32.DLL SHFILEINFO structure
	/// </summary>
	[StructLayout(LayoutKind.Sequential, CharSet=CharSet.Auto)]	
	public struct SHFILEINFO
	{
		public IntPtr hIcon;//icon
		public int iIcon;//icondex
		public uint dwAttributes;//SFGAO_ flags
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst=260)]
		public string szDisplayName;
		[MarshalAs(UnmanagedType.ByValTStr, SizeConst=80)]
		public string szTypeName;
	};
}
