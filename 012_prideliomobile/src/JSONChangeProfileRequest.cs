/*
 * Profile change data: name, contact email, and nested address and phone objects.
 */
namespace pridelio.mobile
{
    public class JSONChangeProfileRequest
    {
        public string name;
        public string contactEmail;
        public JSONAddress address;
        public JSONPhone phone;
    }
}
