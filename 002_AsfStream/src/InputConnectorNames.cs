using DShowNET;

namespace AsfStream
{
	/// <summary>
	/// The names of the crossbar's connectors. They are saved with the settings and matched back by string,
	/// so each connector type keeps one name.
	/// </summary>
	public class InputConnectorNames
	{
		public static string toString(PhysicalConnectorType connectorType)
		{
			// Video_SVideo gives "Video SVideo"; a type with no name gives its number.
			return connectorType.ToString().Replace('_', ' ');
		}
	}
}
