/*
 * Class record with nested school and teacher, and start and end dates held as long values.
 */
namespace pridelio.mobile
{
	public class JSONClass
	{
		public int id;
		public string title;
		public string description;
		public JSONSchool school;
		public JSONTeacher teacher;
		public long startDate;
		public long endDate;
		public string activationCode;
		
		/// <summary>
		/// Display text is only the title, which may be null.
		/// </summary>
		public override string ToString()
		{
			return this.title;
		}
	}
}
