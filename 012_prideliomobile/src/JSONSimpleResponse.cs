/*
 * Error code and message only, for replies with no data payload.
 */
namespace pridelio.mobile {
	public class JSONSimpleResponse
	{
		public int errorCode;
		public string errorMessage;
	}
}
