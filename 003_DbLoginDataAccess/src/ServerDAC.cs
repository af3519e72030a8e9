using System;
using ZALBEREN.Infrastructure.Common.Exceptions;
using ZALBEREN.Infrastructure.Common.RegistryUtils;
using DbLogin.BusinessEntities;
using System.Text;

using SyriRia;

namespace DbLogin.DataAccess
{
    /// <summary>
    /// Summary description for ServerDAC.
    /// </summary>
    public class ServerDAC
    {


        /// <summary>
        /// Gets the Default server from the registry
        /// </summary>
        /// <returns>ServerInfo object</returns>
        public ServerInfo GetDefault()
        {
            // Defaults used when the registry has no value: an empty server name and port 32000.
            string server = string.Empty;
            int port = 32000;
            ServerInfo serverInfo = null ;

            ServerInfo s = new ServerInfo();

            // Any exception while reading the registry makes this method return null, so callers
            // must handle a null ServerInfo.
            try
            {
                server = RegistryHelper.GetSettingString
                    (string.Empty, "ServerName", string.Empty);

                port = RegistryHelper.GetSettingInt
                    (string.Empty, "ServerPort", 32000);


                // if an error occurs, then the assignment never occurs
                serverInfo = new ServerInfo();
                serverInfo.Name = server;
                serverInfo.Port = port;
            }
            catch
            {
                serverInfo = null;
            }

            return serverInfo;
        }

        /// <summary>
        /// Starts the interface
        /// </summary>
        /// <returns></returns>
        public int StartIF()
        {
            // The native status code is returned unchanged; ConvertErrorCodeToString gives its
            // text.
            return DbLoginIf.StartIF();
        }

        /// <summary>
        /// Stops the interface
        /// </summary>
        /// <returns></returns>
        public int StopIF()
        {
            return DbLoginIf.StopIF();
        }

        /// <summary>
        /// Connects to the DbLoginServer
        /// </summary>
        /// <param name="server">Server to connect to</param>
        /// <param name="port">Port the server is listening on.</param>
        /// <returns></returns>
        public int Connect(string server, string port)
        {
            // The port goes to the native interface as a string, unlike the int held in
            // ServerInfo.
            return DbLoginIf.ConnectToDbLoginServer(server, port);
        }

        /// <summary>
        /// Disconnects from the DbLoginServer
        /// </summary>
        /// <returns></returns>
        public void Disconnect()
        {
            DbLoginIf.DisconnectFromDbLoginServer();
        }

        /// <summary>
        /// Logs a user on to the DbLoginServer as the Super User
        /// </summary>
        /// <param name="newId"></param>
        /// <param name="key">ComputerID of the machine</param>
        /// <returns></returns>
        public int SetClientID(UInt32 newId, UInt32 key)
        {
            return DbLoginIf.SetClientID(newId, key);
        }

        /// <summary>
        /// Logs a user into the DbLoginServer by uusing the ADTokenLogon logon method
        /// </summary>
        /// <returns></returns>
        public int ADTokenLogon()
        {
            return DbLoginIf.DbCSADTokenLogon();
        }

        /// <summary>
        /// Logs a user into the DbLoginServer by using the internal logon method
        /// </summary>
        /// <param name="userName">User Identifier</param>
        /// <param name="password">Password</param>
        /// <returns></returns>
        public int InternalLogon(string userName, string password)
        {
            return DbLoginIf.DbCSInternalLogon(userName,password);
        }

        /// <summary>
        /// Writes to the registry the default server and port to use
        /// </summary>
        /// <param name="server">ServerInfo object</param>
        /// <returns></returns>
        public void UpdateServer(ServerInfo server)
        {
            RegistryHelper.SaveSetting(string.Empty, "ServerName", server.Name);
            // The port is stored as its decimal text; GetDefault reads it back with GetSettingInt.
            RegistryHelper.SaveSetting
                (string.Empty, "ServerPort", server.Port.ToString() + string.Empty );
        }


        /// <summary>
        /// Converts error code to string
        /// </summary>
        /// <param name="result">Error code to convert</param>
        /// <returns>Text message corresponding to the error code</returns>
        public string ConvertErrorCodeToString(int result)
        {
            return DbLoginIf.ConvertErrorToString(result);
        }

        /// <summary>
        /// Logs off from the DbLogin Server
        /// </summary>
        public void Logoff()
        {
            DbLoginIf.DbCSLogoff();
        }

        /// <summary>
        /// Fetches the list of Environment names from the DbLoginServer
        /// </summary>
        /// <param name="failReason">Receives the error code of the call</param>
        /// <returns></returns>
        public string GetEnvironmentNameList(ref int failReason)
        {
            // The 32000-character buffer's capacity goes in as length so the native side knows how
            // much it may write. This method makes no retry, so a buffer-too-small result takes
            // the error-text branch below.
            StringBuilder names = new StringBuilder(32000);
            int length = names.Capacity;
            try
            {
                failReason = DbLoginIf.DbCSGetEnvNameList(names, ref length);
            }
            catch (Exception serviceException)
            {
                // ProcessException decides whether the exception propagates; when it returns false
                // the exception is swallowed and execution continues below.
                bool rethrow = ExceptionHelper.ProcessException(serviceException, "DataAccess");
                if (rethrow)
                {
                    throw serviceException;
                }
            }
            // On failure the error text is returned in place of the names, so callers must test
            // failReason, not the string. If the call threw and the exception was not rethrown,
            // failReason keeps the value the caller passed in.
            if (failReason == Errors.DBLOGIN_S_OK)
            {
                return names.ToString();
            }
            else
            {
                return DbLoginIf.ConvertErrorToString(failReason);
            }
        }

        /// <summary>
        /// Fetches the list of application neams from the DbLoginServer that 
        /// are part of the environment passed in.
        /// </summary>
        /// <param name="envName">Environment to get the application names for.</param>
        /// <returns></returns>
        public string GetApplicationNamesByEnvironment(string envName)
        {
            int iRet = -1;
            StringBuilder appNames = new StringBuilder(32000);
            int length = appNames.Capacity;

            iRet = DbLoginIf.DbCSGetAppNameListForEnv(envName, appNames, ref length);

            if (iRet == Errors.DBLOGIN_S_OK)
            {
                return appNames.ToString();
                
            }
            // There may be an error where the environment doesn't exist yet - return empty set
            return string.Empty;
        }

        /// <summary>
        /// Fetches the User Name saved in the registry 
        /// </summary>
        /// <returns></returns>
        public string GetUserName()
        {
            return RegistryHelper.GetSettingString(string.Empty, "UserName", string.Empty);
        }

        /// <summary>
        /// Saves the User Name supplied to the Registry
        /// </summary>
        /// <param name="userName"></param>
        /// <returns></returns>
        public void SaveUserName(string userName)
        {
            RegistryHelper.SaveSetting(string.Empty, "UserName", userName);
        }

		/// <summary>
		/// Adds an Environment
		/// </summary>
		/// <param name="envName">Name of the environment to add</param>
		/// <param name="description">Description of the Environment to add</param>
		/// <returns></returns>
		public int AddEnvironment(string envName, string description)
		{
            try
			{
				// The environment is added first and its description set second, both by name.
				int ret = DbLoginIf.DbCSAddEnvironment(envName);
				if (ret != Errors.DBLOGIN_S_OK)
				{
					return ret;
				}
				ret = DbLoginIf.DbCSSetEnvDescription(envName, description);
				if (ret != Errors.DBLOGIN_S_OK)
				{
					return ret;
				}
			}
			catch(Exception serviceException)
			{
				bool rethrow = ExceptionHelper.ProcessException(serviceException, "DataAccess");
				if (rethrow)
				{
					throw serviceException;
				}
			}
			// Returns DBLOGIN_S_OK when both native calls succeed or an exception is not
			// propagated; a non-OK code from either call is returned above.
			return Errors.DBLOGIN_S_OK;

		}

        public string DbCSGetSchemaList()
        {
            // ret starts at -1 and is overwritten by the native call before it is tested.
            int ret = -1;
            StringBuilder schemas = new StringBuilder(32000);
            int length = schemas.Capacity;

            try
            {
                ret =  DbLoginIf.DbCSGetSchemaList(schemas, ref length);
                // A non-OK code is turned into an exception carrying the error text, so it goes
                // through the same ProcessException handling as a thrown call. If that does not
                // rethrow, whatever the buffer holds is returned.
                if (ret != Errors.DBLOGIN_S_OK)
                {
                    throw new Exception(DbLoginIf.ConvertErrorToString(ret));
                }
            }
            catch (Exception ex)
            {
                bool rethrow = ExceptionHelper.ProcessException(ex, "DataAccess");
                if (rethrow)
                {
                    throw ex;
                }
            }
            return schemas.ToString();
        }

        public string DbCSGetMasterEnvXML()
        {
            StringBuilder MasterEnvXML = new StringBuilder(32000);
            int length = MasterEnvXML.Capacity;
            try
            {
                // A non-OK code is turned into an exception carrying the error text, so it goes
                // through the same ProcessException handling as a thrown call.
                int ret = DbLoginIf.DbCSGetMasterEnvXML(MasterEnvXML, ref length);
                if (ret != Errors.DBLOGIN_S_OK)
                {
                    throw new Exception(DbLoginIf.ConvertErrorToString(ret));
                }
            }
            catch (Exception remoting)
            {
                bool rethrow = ExceptionHelper.ProcessException(remoting, "DataAccess");
                if (rethrow)
                {
                    throw remoting;
                }
            }
            return MasterEnvXML.ToString();
        }

        public void AddApplication(string envName, string appName)
        {
            int ret = DbLoginIf.DbCSAddApplicationToEnvironment(envName, appName);
            // Non-OK codes become exceptions whose message is the native error text; this pattern
            // repeats in the methods below.
            if (ret != Errors.DBLOGIN_S_OK)
            {
                throw new Exception(DbLoginIf.ConvertErrorToString(ret));
            }
        }

        public int DbCSDeleteEnvironment(string envName)
        {
            return DbLoginIf.DbCSDeleteEnvironment(envName);
        }

        public string GetEnvironmentDescription(string envName)
        {
            int ret = -1;
            StringBuilder description = new StringBuilder(32000);
            int length = description.Capacity;

            try
            {
                ret = DbLoginIf.DbCSGetEnvDescription(envName, description, ref length);
                // Any non-OK code gives an empty string, so a failed lookup and an empty
                // description look the same to callers.
                if(ret != Errors.DBLOGIN_S_OK)
                {
                    return string.Empty;
                }
            }
            catch(Exception remoting)
            {
                bool rethrow = ExceptionHelper.ProcessException(remoting, "DataAccess");
                if (rethrow)
                {
                    throw remoting;
                }

            }
            return description.ToString();
        }

        public int SetEnvironmentDescription(string envName, string description)
        {
            int ret = -1;
            ret = DbLoginIf.DbCSSetEnvDescription(envName, description);
            return ret;
        }

        public void ImportApplicationSchema(string applicationName, string version, string schema)
        {
            int ret = DbLoginIf.ImportApplicationSchema(applicationName, version, schema);
            if (ret != Errors.DBLOGIN_S_OK)
            {
                throw new Exception(DbLoginIf.ConvertErrorToString(ret));
            }
        }

        public void SetApplicationSchema(string envName, string applicationName, string version)
        {
            int ret = DbLoginIf.SetApplicationSchema(envName, applicationName, version);
            if (ret != Errors.DBLOGIN_S_OK)
            {
                throw new Exception(DbLoginIf.ConvertErrorToString(ret));
            }
        }

        public void SetApplicationParamValue(string envName, string applicationName, string paramName, string paramValue)
        {
            int ret = DbLoginIf.DbCSSetAppParamStringValue(envName, applicationName, paramName, paramValue);
            if (ret != Errors.DBLOGIN_S_OK)
            {
                throw new Exception(DbLoginIf.ConvertErrorToString(ret));
            }

        }

        public void DbCSDeleteApplication(string envName, string appName)
        {
            int ret = DbLoginIf.DbCSDeleteApplication(envName, appName);
            if (ret != Errors.DBLOGIN_S_OK)
            {
                throw new Exception(DbLoginIf.ConvertErrorToString(ret));
            }
        }

        public void DbCSSetAppParamStringValue(string envName, string appName, string paramName, string paramValue)
        {
            int ret = DbLoginIf.DbCSSetAppParamStringValue(envName, appName, paramName, paramValue);
            if (ret != Errors.DBLOGIN_S_OK)
            {
                throw new Exception(DbLoginIf.ConvertErrorToString(ret));
            }
        }

        public string GetApplicationSchema(string appName, string version)
        {
            StringBuilder SchemaXML = new StringBuilder(32000);
            int length = SchemaXML.Capacity;

            int ret = DbLoginIf.GetApplicationSchema(appName, version, SchemaXML, ref length);
            // When the native call reports the buffer too small, the length it returns through the
            // ref parameter becomes the new capacity and the call is made once more. There is only
            // one retry, so any non-OK result of the second call throws, including too small
            // again.
            if (ret ==  Errors.DBLOGIN_S_BUFFER_TOO_SMALL)
            {
                SchemaXML = new StringBuilder(length);
                ret = DbLoginIf.GetApplicationSchema(appName, version, SchemaXML, ref length);
            }
            if (ret != Errors.DBLOGIN_S_OK)
            {
                throw new Exception(DbLoginIf.ConvertErrorToString(ret));
            }
            return SchemaXML.ToString();
        }
    }
}
