/*
 * Checks a user name and password against the given domain using a Negotiate bind and returns the
 * result; any exception from the context is rethrown to the caller.
 */
namespace DbCapCommsConfig
{
  using System.DirectoryServices.AccountManagement;

  public class Common
  {
    public static bool Validate(string domain, string username, string password)
    {
      bool ret = false;
      try
      {
        using (PrincipalContext pc = new PrincipalContext(ContextType.Domain, domain))
        {
          ret = pc.ValidateCredentials(username, password, ContextOptions.Negotiate);
        }
        return ret;
      }
      catch (System.Exception e)
      {
        throw e;
      }
    }


  }
}
