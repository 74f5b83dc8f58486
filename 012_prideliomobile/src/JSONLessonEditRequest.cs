/*
 * Request data carrying only a lesson title.
 */
namespace pridelio.mobile
{
    public class JSONLessonEditRequest
    {
        public string title;
    }
}
