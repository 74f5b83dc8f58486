/*
 * File names plus a complete flag for finishing an upload.
 */
using System.Collections.Generic;

namespace pridelio.mobile
{
    public class JSONUploadCompleteRequest
    {
        public List<JSONUploadFile> files;
		public bool complete;
    }
}
