/*
 * Wraps the file list carried in a lesson files response.
 */
using System.Collections.Generic;

namespace pridelio.mobile
{
    public class JSONFilesData
    {
        public List<JSONFile> files;
    }
}
