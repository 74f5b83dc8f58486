/*
 * Pairs the id and lessonId returned in a lesson edit response.
 */
namespace pridelio.mobile
{
    public class JSONLessonData
    {
        public int id;
        public int lessonId;
    }
}
