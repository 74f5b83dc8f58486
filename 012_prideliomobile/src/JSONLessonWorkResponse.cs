/*
 * Error code and message plus a list of student work status entries.
 */
using System.Collections.Generic;

namespace pridelio.mobile
{
    public class JSONLessonWorkResponse
    {
		public int errorCode;
		public string errorMessage;
        public List<JSONStudentWorkStatus> data;
    }
}
