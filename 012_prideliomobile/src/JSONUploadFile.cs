/*
 * Names one file in upload and upload-complete requests.
 */
namespace pridelio.mobile
{
    public class JSONUploadFile
    {
        public string name;
    }
}
