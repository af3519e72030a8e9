/*
 * Serves as the factory that remote clients reach to get a ClientInteractive session object, and
 * logs a connection event at standard level each time. The ref overload reports construction
 * problems: it reads the new object's last error message and returns null with that message
 * instead of the object.
 */
using System.Runtime.Remoting;
using System.Runtime.Remoting.Channels;
using System.Runtime.Remoting.Channels.Http;
using System.Runtime.Remoting.Channels.Tcp;
using System.Runtime.Remoting.Lifetime;
using DbCapCommon;
using DbCapRemote;
using RalneMex;

namespace DbCapComms
{
   public class DbCapClassFactory : DbCapClassFactoryDef
   {
       public override ClientInteractiveDef CreateClientInteractive()
       {
           Globals.LogServerEvent("Client connecting..", true, (int) LogLevelEnum.LEVEL_STANDARD);
           return new ClientInteractive();
       }
       /// <summary>
       /// Return errormessage if cannot instantiate
       /// </summary>
       public override ClientInteractiveDef CreateClientInteractive(ref string strerrmsg)
       {
           string serr = "";
           Globals.LogServerEvent("Client connecting..", true, 
              (int)LogLevelEnum.LEVEL_STANDARD);
           ClientInteractive clientif = new ClientInteractive();
           // Any non-empty message means construction failed, so the caller gets null plus
           // strerrmsg. On success strerrmsg is left unchanged.
           serr = clientif.GetLastErrorMessage();
           if (serr != "") {
               strerrmsg = serr;
               return null;
           }
           return clientif;
       }
   }
}
