/*
 * Two string fields, login and password, for a login change request.
 */
namespace pridelio.mobile
{
    public class JSONChangeLoginRequest
    {
        public string login;
        public string password;
    }
}
