/*
 * Wraps a single phone number string for profile data.
 */
namespace pridelio.mobile
{
    public class JSONPhone
    {
		public string number;
    }
}
