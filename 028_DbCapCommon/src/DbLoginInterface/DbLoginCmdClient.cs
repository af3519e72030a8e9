/*
 * Static helpers over DbLoginIf that turn its integer return codes and exceptions into a bool plus
 * a message in strerrmsg. Connect runs StartIF, ConnectToDbLoginServer and SetClientID in that
 * order. GrantSession logs on by credentials or session id, GetSID reads the current session id,
 * and LogOff and Disconnect end the session and the interface.
 */
using System;
using System.Text;

namespace DbLoginInterface
{
    //This class is a wrapper around several similar methods in different code
    //It provides simple access methods to the underlying dblogin interface and methods
    public static class DbLoginCmdClient
    {
        public static bool Connect(string servername, string port, uint cal , uint key, ref string strerrmsg )
        {
            // Checked before StartIF, so missing server details fail without touching the
            // interface.
            if (string.IsNullOrEmpty(servername) || string.IsNullOrEmpty(port))
            {
                strerrmsg = "Incomplete DbLogin server details provided";
                return false;
            }
            try
            {
                DbLoginIf.StartIF();
            }
            catch (Exception e)
            {
                strerrmsg = "DbLogin StartIF Failed. " + e.Message;
                return false;
            }
            // This call signals failure with 0, the opposite of SetClientID and the logon calls,
            // where 0 means success.
            int nret = DbLoginIf.ConnectToDbLoginServer(servername, port);
            if (nret == 0)
            {
                strerrmsg = "Unable to connect to DbLogin server";
                return false;
            }

            nret = DbLoginIf.SetClientID(cal, key);
            if (nret != 0)
            {
                strerrmsg = "Client side DbLogin set client ID failed, error code " + nret;
                return false;
            }
            return true;
        }

        public static bool Disconnect(ref string strerrmsg)
        {
            // Only StopIF is guarded, so an exception from DisconnectFromDbLoginServer reaches the
            // caller. The error text uses the full exception string, stack trace included.
            DbLoginIf.DisconnectFromDbLoginServer();
            try
            {
                DbLoginIf.StopIF();
                return true;
            }
            catch (Exception e)
            {
                strerrmsg = "dblogin stop " + e.ToString();
                return false;
            }
        }

        public static void LogOff()
        {
            DbLoginIf.DbCSLogoff();
        }

        /// <summary>
        /// Username and password take priority over sid. The sid is used when username or password
        /// is empty. With neither a full credential pair nor a sid the call fails before any logon is
        /// attempted.
        /// </summary>
        public static bool GrantSession(string username, string password, string sid, ref string strerrmsg)
        {
            int nret = 0;
            if ((string.IsNullOrEmpty (username) || string.IsNullOrEmpty (password)) && string.IsNullOrEmpty (sid))
            {
                strerrmsg = "No parameters have been passed to grant session";
                return false;
            }
            if (!string.IsNullOrEmpty (username) && !string.IsNullOrEmpty (password))
            {
                string domain = "";
                string login = "";
                string name = "";
                int npos = username.LastIndexOf("\\");
                if (npos < 0) login = username;
                else
                {
                    domain = username.Substring(0, npos);
                    login = username.Substring(npos + 1, username.Length - (npos + 1));
                }
                if (string.IsNullOrEmpty(domain))
                {
                    name = username;
                    nret = DbLoginIf.DbCSInternalLogon(username, password);
                    if (nret != 0)
                    {
                        strerrmsg = GetErrorMessage (nret);
                        return false;
                    }
                }
                else
                {
                    if (domain == ".") name = login;
                    else name = username;
                    nret = DbLoginIf.DbCSADUPLogon(name, password);
                    if (nret != 0)
                    {
                        strerrmsg = GetErrorMessage(nret);
                        return false;
                    }
                }
            }
            else
            {
                // This branch is reached only without a complete credential pair, and the earlier
                // check then guarantees that sid is non-empty.
                if (!string.IsNullOrEmpty(sid))
                {
                    nret = DbLoginIf.DbCSSIDStrLogon(sid);
                    if (nret != 0)
                    {
                        strerrmsg = GetErrorMessage(nret);
                        return false;
                    }
                }
            }
            return true;
        }

        /// <summary>
        /// Maps DbLogin codes to user-facing text. Codes not listed get a generic message with the
        /// number: 99 gives "DbLogin reported error code 99, contact administrator".
        /// </summary>
        private static string GetErrorMessage(int nret)
        {
            string msg = "Successful authentication status";
            if (nret == 0) return msg;
            if (nret == 19) msg = "DbLogin reported data error, error code " + nret;
            else if (nret == 4) msg = "Communications error, contact administrator";
            else if (nret == 1) msg = "Out of memory error, contact administrator";
            else if (nret == 38) msg = "You are not licensed to run application";
            else if (nret == 37) msg = "There are currently no application licenses available";
            else if (nret == 28) msg = "DbLogin configuration error, authentication type not allowed";
            else if (nret == 6) msg = "User name has not been found";
            else if (nret == 32) msg = "Unable to authenticate user, incorrect password";
            else msg = "DbLogin reported error code " + nret + ", contact administrator";
            return msg;
        }

        public static string GetSID(ref string strerrmsg)
        {
            // The builder's capacity and the length passed to GetSIDStr are the same 64. When the
            // call fails, the method returns null, not "".
            int sidMaxLength = 64;
            StringBuilder sidStr = new StringBuilder(sidMaxLength);
            int nret = DbLoginIf.GetSIDStr(sidStr, sidMaxLength);
            if (nret != 0)
            {
                strerrmsg = "GetSID failed with error code " + nret;
                return null;
            }
            return sidStr.ToString();
        }
    }
}
