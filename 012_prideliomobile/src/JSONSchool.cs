/*
 * Holds only a school name, nested in JSONClass.
 */
namespace pridelio.mobile
{
    public class JSONSchool
    {
		public string name;
    }
}
