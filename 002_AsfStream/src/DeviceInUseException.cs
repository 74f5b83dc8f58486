using System;

namespace AsfStream
{
	/// <summary>
	/// Thrown if somebody tries to use a device that's currently in use
	/// by something else (Usually by another AsfStream object)
	/// </summary>
	public class DeviceInUseException:Exception
	{
		/// <summary>
		/// Parameterless form for callers with no message to add.
		/// </summary>
		public DeviceInUseException():base()
		{}

		public DeviceInUseException(string message):base(message)
		{}

		public DeviceInUseException(string message,Exception innerException):base(message,innerException)
		{}
	}
}
