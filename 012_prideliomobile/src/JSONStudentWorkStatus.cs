/*
 * One student's lesson work status; formStudentDetail treats each date of 0 or less as not set.
 */
namespace pridelio.mobile
{
    public class JSONStudentWorkStatus
    {
        public int studentId;
        public string studentName;
        public int status;
        public string lastSyncedDeviceId;
        public long lastSyncedDate;
        public long reviewDate;
        public long completedDate;
    }
}
