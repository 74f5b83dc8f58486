/*
 * Error code and message plus one JSONClass for a class activation reply.
 */
namespace pridelio.mobile
{
    public class JSONClassActivationResponse
    {
		public int errorCode;
		public string errorMessage;
        public JSONClass data;
    }
}
