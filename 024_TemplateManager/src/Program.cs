using System;
using System.Reflection;
using System.Windows.Forms;
using DbCapCommon;
using ZALBEREN.Globalization;

// The DbLogin application this dialog signs in for; the user's settings for it also hold the
// profiles allowed and the access level the capture server reads.
[assembly: AssemblyProduct("DbCapture")]

namespace TemplateManager
{
    /// <summary>
    /// Start of the Query Templates dialog, as the verification client opens it:
    /// TemplateManager server port profile. Signs in through DbLogin, opens a capture server
    /// session on that profile and shows the dialog; deletes are allowed by the user's access level.
    /// </summary>
    static class Program
    {
        [STAThread]
        static void Main(string[] args)
        {
            Application.EnableVisualStyles();
            UIFactory.SetLocalization();
            MessageFactory.Instance.InitializeResource();
            if (args.Length < 3)
            {
                frmdbctQuery.ErrorAlert("Template Manager", "Usage: TemplateManager server port profile");
                return;
            }
            string err = "";
            string dbliserver = QuaneRo.RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerName", "localhost");
            string dbliport = QuaneRo.RegEdit.GetSetting(@"HKEY_LOCAL_MACHINE\Software\ElviRa\DbLogin", "ServerPort", "32000");
            DbLoginLib.Session session = new DbLoginLib.Session();
            if (!session.Connect(dbliserver, dbliport, 0x010200, 0x008100, ref err) || !session.GrantSession("", "", null, true, ref err))
            {
                if (err != "") frmdbctQuery.ErrorAlert("Template Manager", err);
                return;
            }
            int port = 0, version = 0;
            int.TryParse(args[1], out port);
            object client = null, filetransfer = null;
            string[] profiledata = null;
            AccessLevel access = new AccessLevel();
            wcfClientService connection = new wcfClientService();
            if (connection.ConnectWcf(args[0], ref client, ref filetransfer, port, ref version, ref err)
                && ClientIf.TryEngineInit(client, session.GetCurEvn(), session.Version, 101, false, args[0], port, ref err)
                && ClientIf.TrySetLogonTokenEx(client, "", dbliserver, dbliport, session.GetSID(), 0, 0, ref access, ref err)
                && ClientIf.TryDbLISelectProfileByName(client, args[2], ref profiledata, ref err))
            {
                frmdbctQuery form = new frmdbctQuery();
                form.RemoteClient = client;
                form.ProfileName = args[2];
                form.ProfileDisplayName = profiledata[1];
                form.UserName = session.GetUserName();
                form.AllowDelete = access.TemplateManager;
                Application.Run(form);
                ClientIf.TryCloseSession(client, ref err);
            }
            else
                frmdbctQuery.ErrorAlert("Template Manager", err);
            connection.Close();
            session.EndSession();
        }
    }
}
