/*
 * Request data listing the names of files to upload.
 */
using System.Collections.Generic;

namespace pridelio.mobile
{
    public class JSONUploadRequest
    {
        public List<JSONUploadFile> files;
    }
}
