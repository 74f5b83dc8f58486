/*
 * Error code and message plus a list of lessons for a class.
 */
using System.Collections.Generic;

namespace pridelio.mobile
{
    public class JSONClassLessonsResponse
    {
		public int errorCode;
		public string errorMessage;
        public List<JSONLesson> data;
    }
}
