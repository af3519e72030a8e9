// Stands in for the DbLogin client as the DbLoginInterface assembly declares it, for
// DbLoginCmdClient, 019 and DbCapUtil: every call goes to the one DbLogin stand-in,
// SyriRia.DbLoginIf (stubs/DbLogin). Its callers read ConnectToDbLoginServer as non-zero for
// connected, so here it answers 1 for connected and 0 for not.
using System.Text;

namespace DbLoginInterface
{
    public static class DbLoginIf
    {
        public static int StartIF() { return SyriRia.DbLoginIf.StartIF(); }
        public static int StopIF() { return SyriRia.DbLoginIf.StopIF(); }
        public static int ConnectToDbLoginServer(string servername, string port) { return SyriRia.DbLoginIf.ConnectToDbLoginServer(servername, port) == 0 ? 1 : 0; }
        public static int DisconnectFromDbLoginServer() { return SyriRia.DbLoginIf.DisconnectFromDbLoginServer(); }
        public static int SetClientID(uint cal, uint key) { return SyriRia.DbLoginIf.SetClientID(cal, key); }
        public static int DbCSGetServerVer() { return SyriRia.DbLoginIf.DbCSGetServerVer(); }
        public static int DbCSInternalLogon(string user, string password) { return SyriRia.DbLoginIf.DbCSInternalLogon(user, password); }
        public static int DbCSADUPLogon(string user, string password) { return SyriRia.DbLoginIf.DbCSADUPLogon(user, password); }
        public static int DbCSSIDStrLogon(string sid) { return SyriRia.DbLoginIf.DbCSSIDStrLogon(sid); }
        public static int DbCSLogoff() { return SyriRia.DbLoginIf.DbCSLogoff(); }
        public static int GetSIDStr(StringBuilder sid, int maxLength) { return SyriRia.DbLoginIf.GetSIDStr(sid, maxLength); }
        public static string FindServer(string env, string app, string tag, ref int port) { return SyriRia.DbLoginIf.FindServer(env, app, tag, ref port); }
    }

    public static class DbLoginFcnWrap
    {
        public static string GetUserName() { return SyriRia.DbLoginFcnWrap.GetUserName(); }
        public static string GetUserDataField(string envname, string appname, string name, int nlen) { return SyriRia.DbLoginFcnWrap.GetUserDataField(envname, appname, name, nlen); }
        public static string GetUserDataField(string name, int nlen) { return SyriRia.DbLoginFcnWrap.GetUserDataField(name, nlen); }
    }
}
