/*
 * Student entry with id, name, email and class activation date as a long.
 */
namespace pridelio.mobile
{
    public class JSONStudent
    {
		public int id;
		public string name;
		public string contactEmail;
		public long classActivationDate;
    }
}
