/*
 * Error code and message plus a wrapper holding the lesson file list.
 */
namespace pridelio.mobile
{
    public class JSONLessonFilesResponse
    {
		public int errorCode;
		public string errorMessage;
        public JSONFilesData data;
    }
}
