namespace AsfStream
{
	/// <summary>
	/// Holds the current Streamer, so that the settings dialog can replace it and its owner sees the new one.
	/// </summary>
	public class StreamerContainer
	{
		public Streamer Streamer;

		public StreamerContainer(Streamer streamer)
		{
			Streamer = streamer;
		}
	}
}
