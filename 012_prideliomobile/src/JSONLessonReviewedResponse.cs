/*
 * Error code and message plus the lesson record after review.
 */
namespace pridelio.mobile
{
    public class JSONLessonReviewedResponse
    {
		public int errorCode;
		public string errorMessage;
        public JSONLesson data;
    }
}
