/*
 * Small helpers for the admin forms: a pair of ASCII Base64 converters and three FTP operations.
 * The FTP operations upload a local file, download a remote file into memory, and delete a remote
 * file. Each FTP method first adds ConstantData.FTP to the address when it is missing, then
 * appends a slash and the path-encoded file name. It then builds a passive, binary, single-use
 * FtpWebRequest with the given credentials. Failures come back in different forms: UploadFile
 * returns false, DownloadFile returns null and may set a code through its ref argument, and
 * DeleteFile returns a code instead of throwing.
 */
using System;
using System.Text;
using System.Net;
using System.IO;
using System.Web;


namespace DbMailAdmin.Forms
{
    /// <summary>
    /// This class represents the Common
    /// </summary>
    class Common
    {
        /// <summary>
        /// Encodes through ASCII, so each character outside 0–127 becomes '?' before encoding;
        /// "abc" gives the bytes 97, 98, 99 and the text "YWJj".
        /// </summary>
        public static string EncodeTo64(string toEncode)
        {
            byte[] toEncodeAsBytes
                  = System.Text.Encoding.ASCII.GetBytes(toEncode);
            return System.Convert.ToBase64String(toEncodeAsBytes);
        }

        /// <summary>
        /// Inverse of EncodeTo64. Malformed input makes Convert.FromBase64String throw
        /// FormatException, which is not caught here, and decoded bytes above 127 come back as '?'.
        /// </summary>
        public static string DecodeFrom64(string encodedData)
        {
            byte[] encodedDataAsBytes
                = System.Convert.FromBase64String(encodedData);
            return System.Text.Encoding.ASCII.GetString(encodedDataAsBytes);
        }
        public static bool UploadFile(string FTPAddress, string filePath,
                                    string username, string password, string fileName, ref int result)
        {
            try
            {
                if (!FTPAddress.StartsWith(ConstantData.FTP))
                    FTPAddress = ConstantData.FTP + FTPAddress;
                string fileName1 = fileName;
                // UrlPathEncode turns a space into "%20" and keeps "/" as a path separator, so
                // "my file.ini" is sent as "my%20file.ini".
                string URI = string.Format("{0}/{1}", FTPAddress, HttpUtility.UrlPathEncode(fileName));
                // The second argument marks the string as already escaped, so the "%20" produced
                // above is sent as is instead of being escaped again to "%2520".
                Uri firstURI = new Uri(URI, true);

                System.Net.FtpWebRequest reqFTP;
                // Create FtpWebRequest object from the Uri provided
                reqFTP = (FtpWebRequest)FtpWebRequest.Create(firstURI);
                reqFTP.Method = System.Net.WebRequestMethods.Ftp.UploadFile;
                reqFTP.Credentials = new System.Net.NetworkCredential(username, password);
                // Passive mode lets the client open the data connection, binary mode sends bytes
                // without line-ending conversion, and turning off keep-alive closes the control
                // connection after this one request.
                reqFTP.UsePassive = true;
                reqFTP.UseBinary = true;
                reqFTP.KeepAlive = false;

                // The whole local file is read into one buffer sized from its length before the
                // request stream is opened.
                FileStream objReader = File.OpenRead(filePath);
                byte[] buff = new byte[objReader.Length];
                objReader.Read(buff, 0, buff.Length);
                objReader.Close();

                // Getting the request stream connects to the server; closing it completes the
                // upload.
                Stream ftpStream = reqFTP.GetRequestStream();
                ftpStream.Write(buff, 0, buff.Length);
                ftpStream.Close();

                return true;

            }
            catch (Exception ex)
            {
                // Any failure, from opening the local file to the transfer itself, ends here and
                // is reported only as false.
                return false;

            }
        }

        public static byte[] DownloadFile(string FTPAddress, string filename,
                                    string username, string password, ref int result)
        {

            byte[] fileContents = new byte[0];
            try
            {
                if (!FTPAddress.StartsWith(ConstantData.FTP))
                    FTPAddress = ConstantData.FTP + FTPAddress;
                string URI = string.Format("{0}/{1}", FTPAddress, HttpUtility.UrlPathEncode(filename));
                Uri firstURI = new Uri(URI, true);

                // Create FtpWebRequest object from the Uri provided
                FtpWebRequest reqFTP = WebRequest.Create(firstURI) as FtpWebRequest;

                reqFTP.Method = System.Net.WebRequestMethods.Ftp.DownloadFile;
                reqFTP.Credentials = new System.Net.NetworkCredential(username, password);
                reqFTP.UsePassive = true;
                reqFTP.UseBinary = true;
                reqFTP.KeepAlive = false;

                // Open request to download file from the remote server
                FtpWebResponse response = reqFTP.GetResponse() as FtpWebResponse;

                // Start reading data from the response stream
                Stream ftpStream = response.GetResponseStream();
                MemoryStream memoryStream = new MemoryStream();
                // The response is copied in 1 KB chunks into a MemoryStream until Read returns 0,
                // so the size need not be known in advance; a 2500-byte file takes reads of 1024,
                // 1024 and 452 bytes.
                byte[] buffer = new byte[1024];
                int readCount;
                while ((readCount = ftpStream.Read(buffer, 0, buffer.Length)) > 0)
                {
                    memoryStream.Write(buffer, 0, readCount);
                }
                fileContents = memoryStream.ToArray();

                ftpStream.Close();
                memoryStream.Close();
                response.Close();

                return fileContents;

            }
            catch (Exception exp)
            {
                // These tests compare the start of the English message text (Mono puts the
                // server's own reply after the code), so a localized message matches none of them.
                if (exp.Message.StartsWith("The remote name could not be resolved"))
                    result = 0;
                else if (exp.Message.StartsWith("The remote server returned an error: (530)"))
                    result = 1;
                else if (exp.Message.StartsWith("The remote server returned an error: (550)"))
                    result = 2;

                // On failure the result is null, not the empty array set at the start. A code of 0
                // marks an unresolved host, 1 an FTP 530 reply (not logged in) and 2 a 550 reply
                // (file unavailable). For any other message, result keeps its incoming value.
                return null;
            }
        }

        /// <summary>
        /// Returns -1 on success. The codes 1 and 2 mean the same as in DownloadFile; 0 is an
        /// unresolved host or any other error, such as a timeout or a refused connection.
        /// </summary>
        public static int DeleteFile(string FTPAddress, string filename,
                                     string username, string password)
        {

            // Stays -1 unless the catch block replaces it, so -1 means the server accepted the
            // delete.
            int intReturn = -1;
            try
            {
                if (!FTPAddress.StartsWith(ConstantData.FTP))
                    FTPAddress = ConstantData.FTP + FTPAddress;
                // URL of FTP service
                string URI = string.Format("{0}/{1}", FTPAddress, HttpUtility.UrlPathEncode(filename));

                Uri firstURI = new Uri(URI, true);

                // Create FtpWebRequest object

                FtpWebRequest reqFTP = WebRequest.Create(firstURI) as FtpWebRequest;
                reqFTP.Method = System.Net.WebRequestMethods.Ftp.DeleteFile;
                reqFTP.Credentials = new System.Net.NetworkCredential(username, password);
                reqFTP.UsePassive = true;
                reqFTP.UseBinary = true;
                reqFTP.KeepAlive = false;

                string result = String.Empty;
                FtpWebResponse response = (FtpWebResponse)reqFTP.GetResponse();
                long size = response.ContentLength;
                Stream datastream = response.GetResponseStream();
                StreamReader sr = new StreamReader(datastream);

                // The reply body is read to its end and dropped; only whether GetResponse throws
                // decides the return value.
                result = sr.ReadToEnd();
                sr.Close();
                datastream.Close();
                response.Close();
            }
            catch (Exception exp)
            {
                if (exp.Message.StartsWith("The remote name could not be resolved"))
                    intReturn = 0;
                else if (exp.Message.StartsWith("The remote server returned an error: (530)"))
                    intReturn = 1;
                else if (exp.Message.StartsWith("The remote server returned an error: (550)"))
                    intReturn = 2;
                else
                    intReturn = 0;
            }
            return intReturn;
        }
    }
}
