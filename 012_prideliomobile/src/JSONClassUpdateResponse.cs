/*
 * Error code and message plus class data whose teacher is an id.
 */
namespace pridelio.mobile
{
    public class JSONClassUpdateResponse
    {
		public int errorCode;
		public string errorMessage;
        public JSONClassUpdateData data;
    }
}
