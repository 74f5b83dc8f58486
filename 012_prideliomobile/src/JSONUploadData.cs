/*
 * Wraps the name and URI entries of an upload response.
 */
using System.Collections.Generic;

namespace pridelio.mobile
{
    public class JSONUploadData
    {
        public List<JSONUploadDataFile> files;
    }
}
