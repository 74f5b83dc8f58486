/*
 * Class update fields; the teacher is given by id alone through JSONTeacherId, not by name.
 */
namespace pridelio.mobile
{
    public class JSONClassUpdateRequest
    {
        public string title;
        public JSONTeacherId teacher;
        public long startDate;
        public long endDate;
        public string description;
		public bool deleteProgress;
    }
}
