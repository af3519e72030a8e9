/*
 * A user name paired with an integer allocation value.
 */
namespace DbLogin.BusinessEntities
{
    public class UserAllocate
    {
        public string UserName { get; set; }
        public int Value { get; set; }
    }
    
}
