/*
 * Error code and message plus the lesson record returned when a download completes.
 */
namespace pridelio.mobile
{
    public class JSONDownloadCompleteResponse
    {
		public int errorCode;
		public string errorMessage;
		public JSONLesson data;
    }
}
