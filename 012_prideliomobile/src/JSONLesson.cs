/*
 * Lesson record with both an id and a lessonId, an order number, a status code, a media status,
 * and sync, review and completion dates stored as long values.
 */
namespace pridelio.mobile
{
    public class JSONLesson
    {
        public int id;
        public int lessonId;
        public int orderNum;
        public int status;
        public long dateCreated;
        public string title;
        public string password;
        public int mediaStatus;
        public string lastSyncedDeviceId;
        public long lastSyncedDate;
        public long reviewDate;
        public long completedDate;
    }
}
