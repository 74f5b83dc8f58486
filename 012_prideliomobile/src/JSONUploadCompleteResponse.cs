/*
 * Error code and message plus the lesson record after an upload completes.
 */
namespace pridelio.mobile
{
    public class JSONUploadCompleteResponse
    {
		public int errorCode;
		public string errorMessage;
        public JSONLesson data;
    }
}
