/*
 * Address fields, nested in profile change requests and user profile data.
 */
namespace pridelio.mobile
{
    public class JSONAddress
    {
		public string street;
		public string city;
		public string postCode;
        public string stateId;
    }
}
