/*
 * Account details: login, name, email, school name, nested address and phone, and a contract
 * status held as a string.
 */
namespace pridelio.mobile
{
    public class JSONUserProfile
    {
        public string login;
        public string name;
        public string contactEmail;
        public string schoolName;
        public JSONAddress address;
        public JSONPhone phone;
        public string contractStatus;
    }
}
