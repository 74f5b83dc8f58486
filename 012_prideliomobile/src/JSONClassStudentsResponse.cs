/*
 * Error code and message plus the list of students in a class.
 */
using System.Collections.Generic;

namespace pridelio.mobile
{
    public class JSONClassStudentsResponse
    {
		public int errorCode;
		public string errorMessage;
        public List<JSONStudent> data;
    }
}
