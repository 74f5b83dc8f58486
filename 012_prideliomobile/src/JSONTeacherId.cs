/*
 * Refers to a teacher by integer id alone, used in class updates.
 */
namespace pridelio.mobile
{
    public class JSONTeacherId
    {
		public int id;
    }
}
