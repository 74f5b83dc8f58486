/*
 * Error code and message plus the id pair of the edited lesson.
 */
namespace pridelio.mobile {
	public class JSONLessonEditResponse
	{
		public int errorCode;
		public string errorMessage;
        public JSONLessonData data;
	}
}
