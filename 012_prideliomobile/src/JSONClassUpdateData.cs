/*
 * This class is used for class update response.
 * It uses JSONTeacherId for teacher.
 */

namespace pridelio.mobile
{
    /// <summary>
    /// Class data returned after an update; the teacher is referenced only by id, unlike JSONClass.
    /// </summary>
    public class JSONClassUpdateData
    {
        public int id;
        public string title;
        public string description;
        public JSONTeacherId teacher;
        public long startDate;
        public long endDate;
        public string activationCode;
        public bool deleteProgress;
    }
}
