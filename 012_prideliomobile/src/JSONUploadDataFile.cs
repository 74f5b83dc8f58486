/*
 * Pairs a file name with its URI in upload response data.
 */
namespace pridelio.mobile
{
    public class JSONUploadDataFile
    {
        public string name;
        public string uri;
    }
}
