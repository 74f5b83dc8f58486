/*
 * Integer codes for user types and work statuses, grouped as plain constants rather than an enum.
 */
namespace pridelio.mobile
{
    public class JSONConstants
    {
		/// <summary>
		/// User types
		/// </summary>
		public const int typeShoolAdmin = 0;
		public const int typeTeacher = 1;
		public const int typeStudent = 2;
        public const int typeSysAdmin = 3;
        
        /// <summary>
        /// Statuses
        /// </summary>
        public const int statusNew = 0;
        /// <summary>
        /// Status codes run 0 to 4; formStudentDetail shows statusNew when it has no work status
        /// for a student.
        /// </summary>
        public const int statusInProgress = 1;
        public const int statusCompleted = 2;
        public const int statusInReview = 3;
        public const int statusReviewed = 4;
    }
}
