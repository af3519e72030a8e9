using System;

namespace DbCapRemote
{
    /// <summary>
    /// The well-known object a Remoting client asks for a new session.
    /// </summary>
    public abstract class DbCapClassFactoryDef : MarshalByRefObject
    {
        public abstract ClientInteractiveDef CreateClientInteractive();
        public abstract ClientInteractiveDef CreateClientInteractive(ref string strerrmsg);
    }
}
