/*
 * Teacher name and contact email, nested inside JSONClass.
 */
namespace pridelio.mobile
{
    public class JSONTeacher
    {
		public string name;
		public string contactEmail;
    }
}
