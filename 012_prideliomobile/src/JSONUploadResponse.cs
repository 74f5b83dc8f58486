/*
 * Error code and message plus file names with URIs for an upload.
 */
namespace pridelio.mobile
{
    public class JSONUploadResponse
    {
		public int errorCode;
		public string errorMessage;
        public JSONUploadData data;
    }
}
