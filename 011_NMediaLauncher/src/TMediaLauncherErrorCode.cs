namespace NMediaLauncher{
	/// <summary>
	/// The start-up outcome that ReturnMediaLauncherInitialized passes on. No code here names a
	/// code, so none is listed.
	/// </summary>
	public enum TMediaLauncherErrorCode{
	}
}
