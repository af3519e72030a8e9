/*
 * Gathers a document's pages from the DbWebQ server and hands them to mail or fax senders, and
 * also handles link navigation and annotation events for the viewer control. For email and client
 * fax, each page is fetched over HTTP into a per-document temp folder, and its path is recorded in
 * m_emailattachments or m_faxattachments. Those lists are later joined into a MAPI attachment
 * string or a fax request file. Server-side fax, lookups and annotation downloads are single HTTP
 * commands, and their replies are checked for a "**DBAERR**" error prefix. Each download routine
 * clears its attachment list first, so the lists only ever hold the current request's files.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Net;
using System.Xml.XPath;
using System.IO;
using System.Diagnostics;
using System.Threading;
using DbImageViewer;
using DbArchiveLib;
using V1DocumentList;
using QuaneRo;
using System.Net.Security;
using System.Web;
using System.Security.Cryptography.X509Certificates;

namespace DbWebQViewer
{
    public partial class uctlViewer : UserControl
    {
        /// <summary>
        /// Decides whether downloaded email pages get merged into one file before sending. Merging
        /// happens only for non-text blobs (type 3 is handled as text elsewhere) that are not going
        /// out as a PDF and are not JPEGs, and only when multipage TIFFs are enabled; every other
        /// combination returns false.
        /// </summary>
        private bool EmailImageJoinEnabled()
        {
            if (m_blobtype == 3) return false;
            if (m_dbinisettings.EmailToPDF == true) return false;
            if (IsJPEG()) return false;
            if (m_dbinisettings.EmailMultiPageTiffs == false) return false;
            return true;
        }

        /// <summary>
        /// Sends the current document through the local mail client. Lookup data may fill in the
        /// name, address and subject, then the pages are downloaded and optionally joined, and
        /// everything is passed to MapiIf.MailSend. The bselectedonly flag picks between the page
        /// shown in the viewer and every side of the document.
        /// </summary>
        private void EmailClient(bool bselectedonly)
        {
            string strresult = null;
            string strname = "";
            string straddress = "";
            string strsubject = "";
            string strmessage = "";

            string strjointopath = "";

            string defaultsubject = "DbArchive Request :- Document ID" + m_blobvalue;
            strsubject = defaultsubject;

            LogMessage("####### Emailing client side. #########");

            // When lookup is enabled, GetLookedUpMail overwrites only the fields for which the
            // server returned a non-empty value; the default subject survives otherwise.
            if (m_dbinisettings.EmailLookupEnabled == true)
            {
                strresult = LookupExecute("MAILLOOKUP");
                
                GetLookedUpMail(
                    strresult,
                    ref strname,
                    ref straddress,
                    ref strsubject);
            }

            //adjust user's email address if not set from Lookup
            if (string.IsNullOrEmpty(strname))
            {
                // With no looked-up display name, the address doubles as the name, so the mail
                // client still gets a recipient label.
                if (string.IsNullOrEmpty(straddress) == false)
                {
                    strname = straddress;
                }
            }

            // A lookup can only replace the subject with a non-empty value, so this is a final
            // guard that keeps the subject from ever being blank.
            if (string.IsNullOrEmpty(strsubject) == true)
                strsubject = defaultsubject;

            strmessage = "Attached are the documents that have been retrieved from the DbArchive system.";
            
            // A failed download has already shown its own message box, so the method just stops
            // without reporting again.
            if (DownloadEmailAttachments(bselectedonly) == false)
                return;

            if (EmailImageJoinEnabled() == true)
            {
                // On failure, JoinAttachments puts its error text in strjointopath, which is why
                // that variable is shown as the warning message.
                if (JoinAttachments(
                    m_blobvalue,
                    m_emailattachments,
                    m_dbinisettings.UseTifMulti,
                    ref strjointopath) == false)
                {
                    System.Windows.Forms.MessageBox.Show(strjointopath, "Join Email Attachments", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return;
                }
            }

            // Note: CRLF separators must be used to join elements of the string "attachments" passed to MailSend()
            //       in order to attach the documents.
            string strattachments = "";
            // Each attachment path is followed by CRLF, including the last. For example, two files
            // "a.tif" and "b.tif" become "a.tif\r\nb.tif\r\n", with the count 2 passed alongside.
            foreach (string strmailattach in m_emailattachments.FileNames)
            {
                strattachments += strmailattach + "\r\n";
            }

            // Path used to store attachment(s) for deletion
            string strlocalpath = Path.GetTempPath() + "DbWebQ\\" + m_blobvalue;

            int result = 0;
            // MailSend return codes 0 and 1 are both treated as normal outcomes; any other value
            // is shown as a MAPI error, but sending is not retried.
            result = MapiIf.MailSend(
                strname,
                straddress,
                strsubject,
                strmessage,
                strattachments,
                m_emailattachments.FileNames.Count
                );
            if ((result != 0 && result != 1))
                System.Windows.Forms.MessageBox.Show("Mapi error with code " + result, "Email", MessageBoxButtons.OK, MessageBoxIcon.Warning);

            // The folder removed here is built from the same "DbWebQ\" + blob value subfolder name
            // that the download routines pass to FileHandler.GetTempFileName. Purging it removes
            // every page downloaded for this document.
            if (m_dbinisettings.DeletePostEmail == true)
                FileHandler.PurgeFolder(strlocalpath);
        }

        /// <summary>
        /// Runs a MailSendClient's Send on a new thread so the UI is not blocked while the mail
        /// program runs. The catch only covers building the client and starting the thread;
        /// exceptions thrown inside Send on the worker thread are not caught here.
        /// </summary>
        private void TryShellEmailProcess(
            string title,
            string name,
            string address,
            string subject,
            string message,
            string attachments,
            int count,
            string localpath)
        {

            try
            {
                MailSendClient mailsndclient = 
                    new MailSendClient(
                    title,
                    name,
                    address,
                    subject,
                    message,
                    attachments,
                    count);
                // The client gets the delete flag and folder so that it can remove the attachments
                // itself after sending, on its own thread.
                mailsndclient.DeleteFiles = m_dbinisettings.DeletePostEmail;
                mailsndclient.Folder = localpath;
                Thread threadProcessClient = new Thread(new ThreadStart(mailsndclient.Send));
                threadProcessClient.Start();
            }
            catch (Exception excp)
            {
                MessageBox.Show("Failed to execute email client. " + excp.ToString(),
                    title,
                    MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Fetches the document as a single PDF with the GETBLOBCONVERT command and USAGE=PDF,
        /// asking for page index 1. Success leaves exactly one entry in m_emailattachments.
        /// </summary>
        private bool DownloadAllEmailAttachsToPDF()
        {
            string strtmpout = "";
            string strerrmsg = "";
            string strhttpcall = "";
            string strextension = "";

            LogMessage("####### Emailing all document pages to PDF. #########");

            m_emailattachments.FileNames.Clear();

            //generate temporary output file

            strextension = ".pdf";

            // The base name uses suffix "_1" to match the page index requested below. For example,
            // blob value "4711" gives base "4711_1" with extension ".pdf" in subfolder
            // "DbWebQ\4711".
            strtmpout = FileHandler.GetTempFileName(
                m_blobvalue + "_1",
                strextension,
                "DbWebQ\\" + m_blobvalue);

            // A null name from GetTempFileName means the temp storage could not be used, so no
            // request is made.
            if (strtmpout == null)
            {
                MessageBox.Show("Unable to write to file storage", "Download Email Attachments", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            //download the document page into the local file

            HttpWebResponse HTTPResponse = null;
            Stream HTTPStream = null;
            StreamReader StreamReader = null;

            strhttpcall = m_dbwebqhosturl +
                m_dbwebqurl + "?" +
                m_dbqcmdname + "=GETBLOBCONVERT" + "&" +
                m_sidname + "=" + m_sidvalue + "&" +
                m_blobname + "=" + m_blobvalue + "&" +
                m_blobtypename + "=" + m_blobtypevalue + "&" +
                m_pageidxname + "=1" + "&"+
                "USAGE=PDF";

            LogMessage(strhttpcall);

            // When the request fails to open, the close call is skipped and only the error text is
            // shown and logged.
            bool http = DbHTTPOpenHttpRequest(strhttpcall, ref HTTPResponse, ref HTTPStream, ref StreamReader, ref strerrmsg);
            if (http == false)
            {
                LogMessage(strerrmsg);
                MessageBox.Show(strerrmsg, "Download Email Attachments", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            else
            {
                bool bresult = false;
                LogMessage("Email download request successful");
                bresult = SaveEmailAttachment(HTTPStream, strtmpout);
                // The response is closed after saving whether or not the save succeeded; the save
                // result is what the caller sees.
                DbHTTPCloseHttpRequest(ref HTTPResponse, ref HTTPStream, ref StreamReader, ref strerrmsg);
                return bresult;
            }
        }

        /// <summary>
        /// Downloads every side from 1 to m_numsides in native format. It stops at the first
        /// failure, leaving the files fetched so far in the list. With m_numsides at 0 the loop
        /// does not run, and the method returns true with an empty list.
        /// </summary>
        private bool DownloadAllEmailAttachsToNative()
        {
            LogMessage("####### Download all document pages to native format for emailing. #########");

            m_emailattachments.FileNames.Clear();

            for (int I = 1; I <= m_numsides; I++)
            {
                if (DownloadEmailIndex(I) == false)
                    return false;
            }

            return true;
        }

        /// <summary>
        /// Downloads only the page at m_pagepos, following the viewer's toolbar mode. Duplex sends
        /// the front plus the back when there is one, front/back mode sends only the back, and
        /// otherwise only the front is sent.
        /// </summary>
        private bool DownloadSelectedEmailAttachsToNative()
        {
            LogMessage("####### Download selected pages to native format for emailing. #########");

            m_emailattachments.FileNames.Clear();

            bool Found = false;
            Page pI = m_pages.GetPageBySidePosition(m_pagepos, ref Found);
            if (pI == null)
            {
                MessageBox.Show("Emailing unable to download documents", "DbWebQ Client", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            if (tbbtnViewDuplex.Checked)
            {
                if (DownloadEmailIndex(pI.FrontPosition) == false)
                    return false;
                if (string.IsNullOrEmpty(pI.BackName) == false)
                {
                    if (DownloadEmailIndex(pI.BackPosition) == false)
                        return false;
                }
            }
            else
            {
                if (tbbtnFrontBack.Checked)
                {
                    // In front/back mode the back is the page being viewed, so a page with no back
                    // name is an error rather than being silently replaced by the front.
                    if (string.IsNullOrEmpty(pI.BackName))
                    {
                        MessageBox.Show("Emailing unable to download back page", "DbWebQ Client", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        return false;
                    }
                    if (DownloadEmailIndex(pI.BackPosition) == false)
                        return false;
                }
                else
                {
                    if (DownloadEmailIndex(pI.FrontPosition) == false)
                        return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Downloads one side, given by its 1-based index, with GETBLOBCACHE into a temp file whose
        /// extension follows the blob kind. Text blobs (type 3) get ".txt", JPEGs ".jpg" and
        /// everything else ".tif". For example, blob "4711" side 2 of a TIFF document is requested
        /// with page index 2 and saved under base name "4711_2" with ".tif".
        /// </summary>
        private bool DownloadEmailIndex(int idx)
        {
            string strtmpout = "";
            string strerrmsg = "";
            string strhttpcall = "";
            string strextension = "";

            if (m_blobtype == 3)
                strextension = ".txt";
            else
            {
                if (IsJPEG())
                    strextension = ".jpg";
                else
                    strextension = ".tif";
            }

            //generate temporary output file

            strtmpout = FileHandler.GetTempFileName(
                m_blobvalue + "_" + idx.ToString(),
                strextension,
                "DbWebQ\\" + m_blobvalue);

            if (strtmpout == null)
            {
                MessageBox.Show("Unable to write to file storage", "Download Email Attachments", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            //download the document page

            HttpWebResponse HTTPResponse = null;
            Stream HTTPStream = null;
            StreamReader StreamReader = null;

            strhttpcall = m_dbwebqhosturl +
                m_dbwebqurl + "?" +
                m_dbqcmdname + "=GETBLOBCACHE" + "&" +
                m_sidname + "=" + m_sidvalue + "&" +
                m_blobname + "=" + m_blobvalue + "&" +
                m_blobtypename + "=" + m_blobtypevalue + "&" +
                m_pageidxname + "=" + idx.ToString();

            LogMessage(strhttpcall);

            bool http = DbHTTPOpenHttpRequest(strhttpcall, ref HTTPResponse, ref HTTPStream, ref StreamReader, ref strerrmsg);
            if (http == false)
            {
                LogMessage(strerrmsg);
                MessageBox.Show(strerrmsg, "Download Email Attachments", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            else
            {
                bool bresult = false;
                LogMessage("Email download request successful");
                bresult = SaveEmailAttachment(HTTPStream, strtmpout);
                DbHTTPCloseHttpRequest(ref HTTPResponse, ref HTTPStream, ref StreamReader, ref strerrmsg);
                // Saving also appends the file to m_emailattachments inside SaveRawFile, so a
                // false result here means that page is missing from the list.
                if (bresult == false)
                    return false;
            }

            return true;
        }

        /// <summary>
        /// Chooses the email download path. PDF conversion applies only when EmailToPDF is set and
        /// the blob is not text, and it always sends the whole document, ignoring bselectedonly.
        /// Otherwise native pages are fetched, either the selected ones or all of them.
        /// </summary>
        private bool DownloadEmailAttachments(bool bselectedonly)
        {
            bool bresult = false;

            if (m_dbinisettings.EmailToPDF == true && 
                m_blobtype != 3)
            {
                bresult = DownloadAllEmailAttachsToPDF();
            }
            else
            {
                if (bselectedonly == true)
                    bresult = DownloadSelectedEmailAttachsToNative();
                else
                    bresult = DownloadAllEmailAttachsToNative();
            }

            return bresult;
        }

        /// <summary>
        /// Wraps SaveRawFile so that any exception while copying the HTTP stream becomes a message
        /// box and a false return, which the download loops use to stop.
        /// </summary>
        private bool SaveEmailAttachment(Stream HTTPStream, string filename)
        {
            try
            {
                m_emailattachments.SaveRawFile(HTTPStream, filename);
                return true;
            }
            catch (Exception excp)
            {
                MessageBox.Show(excp.ToString(), "Download Email Attachments", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
        }

        /// <summary>
        /// Picks the fax download set. Unlike email, there is no PDF option; the only choice is the
        /// selected page or all pages.
        /// </summary>
        private bool DownloadFaxAttachments(bool bselectedonly)
        {
            bool bresult = false;

            if (bselectedonly == true)
                bresult = DownloadSelectedFaxAttachments();
            else
                bresult = DownloadAllFaxAttachments();

            return bresult;
        }

        /// <summary>
        /// Mirrors the email selection rules for faxing, but the first page written gets bconvert
        /// set to true and a duplex back page gets false. Exactly one file per fax is therefore
        /// fetched through conversion.
        /// </summary>
        private bool DownloadSelectedFaxAttachments()
        {
            LogMessage("####### Download selected document pages to native format for faxing. #########");

            m_faxattachments.FileNames.Clear();

            bool bfound = false;
            Page pg = m_pages.GetPageBySidePosition(m_pagepos, ref bfound);
            if (pg == null)
            {
                MessageBox.Show("Faxing unable to download documents", "DbWebQ Client",
                    MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            if (tbbtnViewDuplex.Checked)
            {
                if (DownloadFaxAttachment(pg.FrontPosition, true) == false)
                    return false;

                if (string.IsNullOrEmpty(pg.BackName) == false)
                {
                    if (DownloadFaxAttachment(pg.BackPosition, false) == false)
                        return false;
                }
            }
            else
            {
                if (tbbtnFrontBack.Checked)
                {
                    if (string.IsNullOrEmpty(pg.BackName))
                    {
                        MessageBox.Show("Faxing unable to download back page", "DbWebQ Client",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        return false;
                    }
                    if (DownloadFaxAttachment(pg.BackPosition, true) == false)
                        return false;
                }
                else
                {
                    if (DownloadFaxAttachment(pg.FrontPosition, true) == false)
                        return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Downloads all sides for faxing, converting only side 1. For example, with three sides,
        /// side 1 uses GETBLOBCONVERT and sides 2 and 3 use GETBLOBCACHE, all with USAGE=FAX.
        /// </summary>
        private bool DownloadAllFaxAttachments()
        {
            LogMessage("####### Download all document pages to native format for faxing. #########");

            m_faxattachments.FileNames.Clear();

            for (int I = 1; I <= m_numsides; I++)
            {
                if (I == 1)
                {
                    if (DownloadFaxAttachment(I, true) == false)
                        return false;
                }
                else
                {
                    if (DownloadFaxAttachment(I, false) == false)
                        return false;
                }
            }

            return true;
        }

        /// <summary>
        /// Downloads one side for faxing. Text blobs (type 3) are always fetched with GETBLOBCACHE
        /// and no USAGE parameter. Other blobs use GETBLOBCONVERT when bconvert is true and
        /// GETBLOBCACHE otherwise, both with USAGE=FAX. Non-text pages are always saved as ".tif",
        /// even for JPEG documents.
        /// </summary>
        private bool DownloadFaxAttachment(int idx, bool bconvert)
        {
            string strtmpout = "";
            string strerrmsg = "";
            string strhttpcall = "";
            string strextension = "";

            if (m_blobtype == 3)
                strextension = ".txt";
            else
                strextension = ".tif";

            //generate temporary output file

            strtmpout = FileHandler.GetTempFileName(
                m_blobvalue + "_" + idx.ToString(),
                strextension,
                "DbWebQ\\" + m_blobvalue);

            if (strtmpout == null)
            {
                MessageBox.Show("Unable to write to file storage", "Download Fax Attachments", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            //download the document page

            HttpWebResponse HTTPResponse = null;
            Stream HTTPStream = null;
            StreamReader StreamReader = null;

            if (m_blobtype == 3)
            {
                strhttpcall = m_dbwebqhosturl +
                    m_dbwebqurl + "?" +
                    m_dbqcmdname + "=GETBLOBCACHE" + "&" +
                    m_sidname + "=" + m_sidvalue + "&" +
                    m_blobname + "=" + m_blobvalue + "&" +
                    m_blobtypename + "=" + m_blobtypevalue + "&" +
                    m_pageidxname + "=" + idx.ToString();
            }
            else
            {
                if (bconvert == true)
                {
                    strhttpcall = m_dbwebqhosturl + 
                        m_dbwebqurl + "?" +
                        m_dbqcmdname + "=GETBLOBCONVERT" + "&" +
                        m_sidname + "=" + m_sidvalue + "&" +
                        m_blobname + "=" + m_blobvalue + "&" +
                        m_blobtypename + "=" + m_blobtypevalue + "&" +
                        m_pageidxname + "=" + idx.ToString() +
                        "&USAGE=FAX";
                }
                else
                {
                    strhttpcall = m_dbwebqhosturl + 
                        m_dbwebqurl + "?" +
                        m_dbqcmdname + "=GETBLOBCACHE" + "&" +
                        m_sidname + "=" + m_sidvalue + "&" +
                        m_blobname + "=" + m_blobvalue + "&" +
                        m_blobtypename + "=" + m_blobtypevalue + "&" +
                        m_pageidxname + "=" + idx.ToString() +
                        "&USAGE=FAX";
                }
            }

            LogMessage(strhttpcall);

            bool http = DbHTTPOpenHttpRequest(strhttpcall, ref HTTPResponse, ref HTTPStream, ref StreamReader, ref strerrmsg);
            if (http == false)
            {
                LogMessage(strerrmsg);
                MessageBox.Show(strerrmsg, "Download Fax Attachments", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
            else
            {
                bool bresult = false;
                LogMessage("Fax download request successful");
                bresult = SaveFaxAttachment(HTTPStream, strtmpout);
                DbHTTPCloseHttpRequest(ref HTTPResponse, ref HTTPStream, ref StreamReader, ref strerrmsg);
                return bresult;
            }
        }

        /// <summary>
        /// Same as SaveEmailAttachment but stores into m_faxattachments, so email and fax file
        /// lists stay separate.
        /// </summary>
        private bool SaveFaxAttachment(Stream HTTPStream, string filename)
        {
            try
            {
                m_faxattachments.SaveRawFile(HTTPStream, filename);
                return true;
            }
            catch (Exception excp)
            {
                MessageBox.Show(excp.ToString(), "Download Fax Attachments", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
        }

        /// <summary>
        /// The EmailType setting is compared without regard to case; "SERVER" in any casing selects
        /// server mail, and any other value selects the local client for all pages.
        /// </summary>
        private void EMailDocument()
        {
            if (m_dbinisettings.EmailType.ToUpper() == "SERVER")
                EmailServer();
            else
                EmailClient(false);
        }

        /// <summary>
        /// Parses a lookup reply into mail fields. The reply is split once at the first form feed,
        /// and everything before it is discarded. The rest is read line by line as "KEY:value",
        /// with keys matched regardless of case.
        /// </summary>
        private void GetLookedUpMail(string data, ref string name, ref string address, ref string subject)
        {
            string strin = "";
            string strfeedback = "";
            string strresult = "";

            string mail_name = null;
            string mail_address = null;
            string mail_subject = null;

            // If the reply has no form-feed separator the caller's values are left untouched.
            if (DbArchiveLib.Common.Split(data, ref strfeedback, ref strresult, '\x0C') == false)
                return;

            string strlookupresult = strresult;

            string[] astrlookupresult = strlookupresult.Split('\n');
            for (int I = 0; I < astrlookupresult.Length; I++)
            {
                strlookupresult = astrlookupresult[I];
                // Lines are split on LF and then stripped of a trailing CR, so both LF and CRLF
                // replies parse the same way.
                strin = strlookupresult.TrimEnd('\r');

                string strtrimed = "";
                string strdata = "";

                if (DbArchiveLib.Common.Split(strin, ref strtrimed, ref strdata, ':') == true)
                {

                    if (strtrimed.ToUpper() == "MAIL_NAME")
                    {
                        // Only the first occurrence of each key is kept. For example, two
                        // "MAIL_NAME:" lines, "Sales" then "Support", yield "Sales".
                        if (mail_name == null)
                            mail_name = strdata;
                    }
                    else if (strtrimed.ToUpper() == "MAIL_ADDRESS")
                    {
                        if (mail_address == null)
                            mail_address = strdata;
                    }
                    else if (strtrimed.ToUpper() == "MAIL_SUBJECT")
                    {
                        if (mail_subject == null)
                            mail_subject = strdata;
                    }
                }
            }

            // Only non-empty values overwrite the ref parameters, so a line like "MAIL_SUBJECT:"
            // with nothing after the colon keeps the caller's default subject.
            if (string.IsNullOrEmpty(mail_name) == false)
                name = mail_name;

            if (string.IsNullOrEmpty(mail_address) == false)
                address = mail_address;

            if (string.IsNullOrEmpty(mail_subject) == false)
                subject = mail_subject;
        }

        /// <summary>
        /// Fax counterpart of GetLookedUpMail, with the same form-feed split, first-occurrence rule
        /// and non-empty override. It reads the keys CONTACT_NAME, FAX_NO, COMPANY and SUBJECT.
        /// </summary>
        private void GetLookedUpFax(string data, ref string name, ref string number, ref string company, ref string subject)
        {
            string strin = "";
            string strfeedback = "";
            string strresult = "";

            string fax_name = null;
            string fax_no = null;
            string fax_company = null;
            string fax_subject = null;

            if (DbArchiveLib.Common.Split(data, ref strfeedback, ref strresult, '\x0C') == false)
                return;

            string strlookupresult = strresult;

            string[] astrlookupresult = strlookupresult.Split('\n');
            for (int I = 0; I < astrlookupresult.Length; I++)
            {
                strlookupresult = astrlookupresult[I];
                strin = strlookupresult.TrimEnd('\r');

                string strtrimed = "";
                string strdata = "";

                if (DbArchiveLib.Common.Split(strin, ref strtrimed, ref strdata, ':') == true)
                {

                    if (strtrimed.ToUpper() == "CONTACT_NAME")
                    {
                        if (fax_name == null)
                            fax_name = strdata;
                    }
                    else if (strtrimed.ToUpper() == "FAX_NO")
                    {
                        if (fax_no == null)
                            fax_no = strdata;
                    }
                    else if (strtrimed.ToUpper() == "COMPANY")
                    {
                        if (fax_company == null)
                            fax_company = strdata;
                    }
                    else if (strtrimed.ToUpper() == "SUBJECT")
                    {
                        if (fax_subject == null)
                            fax_subject = strdata;
                    }
                }
            }

            if (string.IsNullOrEmpty(fax_name) == false)
                name = fax_name;

            if (string.IsNullOrEmpty(fax_no) == false)
                number = fax_no;

            if (string.IsNullOrEmpty(fax_company) == false)
                company = fax_company;

            if (string.IsNullOrEmpty(fax_subject) == false)
                subject = fax_subject;
        }

        /// <summary>
        /// Creates the named file with three fixed text lines, but only if it does not already
        /// exist; an existing file is left unchanged. I/O errors and other errors are reported in
        /// separate message boxes.
        /// </summary>
        private void BasicWriteTextMode(string FileName)
        {
            try
            {
                if (File.Exists(FileName) == false)
                {
                    using (StreamWriter sw = File.CreateText(FileName))
                    {
                        sw.WriteLine("Hello");
                        sw.WriteLine("And");
                        sw.WriteLine("Welcome");
                    }
                }
            }
            catch (IOException e)
            {
                MessageBox.Show(e.ToString(), "I/O Error", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
            catch (Exception e)
            {
                Console.WriteLine("The process failed: {0}", e.ToString());
                MessageBox.Show(e.ToString(), "Genaral Error", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void toolStripButton1_Click(object sender, EventArgs e)
        {
            wbBlobDisplay1.Navigate(@"d:\dblogingrant.doc");
        }

        /// <summary>
        /// Toolbar handler that navigates to the document link chosen in tbcbLinks.
        /// </summary>
        private void tbbtnLinkNavigate_Click(object sender, EventArgs e)
        {
            LinkNavigate();
        }

        /// <summary>
        /// Runs a server lookup command such as "MAILLOOKUP" or "FAXLOOKUP", passing the current
        /// document's tag values in the URL. It returns the raw reply text, or null when there are
        /// no tags or the server reports an error. Callers still pass a null result on to the
        /// GetLooked* parsers.
        /// </summary>
        private string LookupExecute(string strcommand)
        {
            string strhttpcall = "";

            // Without tags there is nothing to look up, so no request is sent.
            if (m_tags.Names.Count == 0)
                return null;

            string strtags = m_tags.TagsToURLPart();

            strhttpcall = m_dbwebqhosturl +
                m_dbwebqurl + "?" +
                m_dbqcmdname + "=" + strcommand + "&" +
                m_sidname + "=" + m_sidvalue + "&" +
                m_blobname + "=" + m_blobvalue + "&" +
                strtags;

            LogMessage(strhttpcall);

            string data = ReadURLData(strhttpcall, "Lookup", m_dbinisettings.HTMLCharSet);

            if (IsServerProcessError(data, "Lookup") == true)
                return null;

            LogMessage("Lookup successfully executed");

            return data;
        }

        /// <summary>
        /// Treats a reply whose first tab-separated field is "**DBAERR**" as a server error. It
        /// logs and shows the rest of the reply and returns true so the caller abandons the
        /// operation.
        /// </summary>
        private bool IsServerProcessError(string data, string title)
        {
            string strmsg = "";

            if (IsErrorStatus(data, "**DBAERR**", ref strmsg) == true)
            {
                LogMessage(strmsg);
                MessageBox.Show(strmsg, title, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return true;
            }

            return false;
        }

        /// <summary>
        /// Splits strin at the first tab and compares the leading part with strid, ignoring case.
        /// For example, "**dbaerr**\tSession expired " matches and sets strmsg to "Session
        /// expired". A reply without a tab never counts as an error.
        /// </summary>
        private bool IsErrorStatus(string strin, string strid, ref string strmsg)
        {
            string strtrimed = "";
            string strdata = "";

            if (DbArchiveLib.Common.Split(strin, ref strtrimed, ref strdata, '\u0009') == true)
            {
                if (strtrimed.ToUpper() == strid.ToUpper())
                {
                    strmsg = strdata.Trim();
                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Opens a search for the linked document in a separate process. The value of the current
        /// document's source tag is looked up by index, URL-encoded, and used in an equality search
        /// (S0O=EQ) on the target document type's target tag.
        /// </summary>
        private void LinkNavigate()
        {
            string strresult = "";

            if (m_links.DocumentLinks.Count == 0)
                return;

            if (tbcbLinks.Items.Count == 0)
                return;

            int nidx = tbcbLinks.SelectedIndex;

            // Only the upper bound of the combo index is checked against the link list; the lists
            // are expected to line up entry for entry.
            if (tbcbLinks.SelectedIndex > m_links.DocumentLinks.Count - 1)
                return;

            Link link = (Link)m_links.DocumentLinks[nidx];

            // fetch tag

            string locationVMFetch = "";

            // The link's source tag index must address an existing tag value; otherwise the link
            // data cannot be used and navigation stops.
            if (link.TagIndexSource > m_tags.Values.Count - 1)
            {
                MessageBox.Show("Unexpected errror, illegal link data supplied", "Navigate to Link", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            locationVMFetch = URLEncodeData((string)m_tags.Values[link.TagIndexSource]);

            strresult = m_dbwebqhosturl +
                m_dbwebqurl +
                "?" +
                m_dbqcmdname + "=" + m_dbqcmdsearchvalue +
                "&" +
                 m_docidname + "=" + link.DocumentTypeNameTarget +
                "&" +
                m_sidname + "=" + m_sidvalue + "&" +
                "S0F=" + link.TagIndexTarget +
                "&S0O=EQ&S0V=" + locationVMFetch +
                "&" +
                m_pageidxname + "=1";

            try
            {
                Process process = new Process();
                // Configure the process using the StartInfo properties.
                process.StartInfo.FileName = "iexplore.exe";
                // The whole search URL is passed as the single command-line argument of the
                // started executable.
                process.StartInfo.Arguments = strresult;
                process.EnableRaisingEvents = false;
                process.Start();

            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.ToString(), "Navigate to Link", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Percent-encodes every character except ASCII letters and digits, using the character
        /// code in uppercase hex. For example, a space (32) becomes "%20" and "é" (233) becomes
        /// "%E9". LF and CR get an extra leading zero so they come out as "%0A" and "%0D".
        /// </summary>
        private string DbURLEncode(string strin)
        {
            StringBuilder strout = new StringBuilder();
            char c;
            string str = strin;
            for (int I = 0; I < str.Length; I++)
            {
                c = str[I];
                if ((c >= '0' && c <= '9') || (c >= 'A' && c <= 'Z') || (c >= 'a' && c <= 'z'))
                {
                    strout.Append(c);
                }
                else
                {
                    if (c == '\n' || c == '\r') //CR LF strings typiclly Notes text boxes
                        strout.Append("%0" + ((int)c).ToString("X"));
                    else
                        strout.Append("%" + ((int)c).ToString("X"));
                }

            }
            return strout.ToString();
        }

        /// <summary>
        /// Asks the server to send the fax itself with the SVRFAX command. Lookup values prefill
        /// the frmFax dialog, and its edited values, with defaults for a blank subject or message,
        /// are added to the URL.
        /// </summary>
        private void FaxServer()
        {
            string strhttpcall = "";
            string strresult = null;
            string strfaxname = "";
            string strfaxnumber = "";
            string strfaxcompany = "";
            string strfaxsubject = "";
            string strfaxmessage = "";

            string strdefaultsubject = "DbArchive Request :- Document ID" + m_blobvalue;
            strfaxsubject = strdefaultsubject;
            if (m_dbinisettings.FaxLookupEnabled == true)
            {
                strresult = LookupExecute("FAXLOOKUP");

                GetLookedUpFax(
                    strresult,
                    ref strfaxname,
                    ref strfaxnumber,
                    ref strfaxcompany,
                    ref strfaxsubject);
            }

            frmFax frm = new frmFax();
            frm.FaxName = strfaxname;
            frm.FaxNumber = strfaxnumber;
            frm.Company = strfaxcompany;
            frm.Subject = strfaxsubject;

            frm.ShowDialog();

            // Cancelling the dialog ends the operation before any request is built.
            if (frm.OKClicked == false)
            {
                frm.Close();
                return;
            }

            strfaxname = frm.FaxName;
            strfaxnumber = frm.FaxNumber;
            strfaxcompany = frm.Company;
            strfaxsubject = frm.Subject;
            if (string.IsNullOrEmpty(strfaxsubject) == true)
                strfaxsubject = strdefaultsubject;
            strfaxmessage = frm.Message;
            if (string.IsNullOrEmpty(strfaxmessage) == true)
                strfaxmessage = "Attached are the documents that have been retrieved from the DbArchive system.";

            frm.Close();

            // http fax

            strhttpcall = m_dbwebqhosturl +
                m_dbwebqurl + "?" +
                m_dbqcmdname + "=SVRFAX" + "&" +
                m_sidname + "=" + m_sidvalue + "&" +
                m_blobname + "=" + m_blobvalue;

            // The request is sent only when both a recipient name and a number are present;
            // otherwise the method returns without contacting the server or telling the user. The
            // company may be empty and is still sent as an empty parameter.
            if (string.IsNullOrEmpty(strfaxname) == false &&
                string.IsNullOrEmpty(strfaxnumber) == false)
            {
                strhttpcall += "&FAXNAME=" + URLEncodeData(strfaxname);
                strhttpcall += "&FAXNO=" + URLEncodeData(strfaxnumber);
                strhttpcall += "&FAXCO=" + URLEncodeData(strfaxcompany);
                strhttpcall += "&FAXSUB=" + URLEncodeData(strfaxsubject);
                strhttpcall += "&FAXMSG=" + URLEncodeData(strfaxmessage);

                LogMessage(strhttpcall);

                // This call uses m_const_asc_name as its character set, where other reads use the
                // configured HTMLCharSet. A null reply means the read already failed, so no error
                // check follows.
                string data = ReadURLData(strhttpcall, "Fax", m_const_asc_name);
                
                if (data == null)
                    return;
                if (IsServerProcessError(data, "Fax") == true)
                    return;

                LogMessage("Fax server side complete");
            }
        }

        /// <summary>
        /// Faxes through the external fax program configured under the user's registry settings.
        /// Pages are downloaded and, for non-text blobs, joined. A request file listing the
        /// attachments is written, and the program is launched with "RQ:" plus that file's path.
        /// </summary>
        private void FaxClient(bool selectedonly)
        {
            string strresult = null;
            string strname = "";
            string strnumber = "";
            string strcompany = "";
            string strsubject = "";

            bool bretrieve = false;

            LogMessage("####### Faxing client side. #########");

            string defaultsubject = "DbArchive Request :- Document ID" + m_blobvalue;
            strsubject = defaultsubject;
                       
            if (m_dbinisettings.FaxLookupEnabled == true)
            {
                strresult = LookupExecute("FAXLOOKUP");

                GetLookedUpFax(
                    strresult,
                    ref strname,
                    ref strnumber,
                    ref strcompany,
                    ref strsubject);
            }

            if (string.IsNullOrEmpty(strsubject))
                strsubject = defaultsubject;

            // The download result is checked only after CovertBLOBToDisplayFormat has run, so that
            // call happens even when the download failed. For text blobs the result is not checked
            // at all.
            bretrieve = DownloadFaxAttachments(selectedonly);

            if (m_blobtype != 3)
            {
                CovertBLOBToDisplayFormat();

                if (bretrieve == false)
                {
                    return;
                }
                if (JoinFaxAttachments() == false)
                {
                    return;
                }
            }

            // An empty registry value means no fax program is configured, and the fax stops here
            // after the pages have already been downloaded.
            string strexec = RegEdit.GetSetting("HKEY_CURRENT_USER\\SOFTWARE\\VB and VBA Program Settings\\dbclient\\general", "fax_executable_path", "");
            if (string.IsNullOrEmpty(strexec))
            {
                MessageBox.Show("Cannot find faxing application. Unable to send fax.", "Fax", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }

            string strreqfilename = FileHandler.GetTempFileName(
                "req",
                ".tmp",
                "DbWebQ\\" + m_blobvalue);
            // GenerateRequestFile lists the paths currently in m_faxattachments, so it must run
            // after the download and join steps have filled that list.
            if (GenerateRequestFile(
                strreqfilename,
                m_faxattachments.FileNames,
                strname, strnumber, strcompany, strsubject) == false)
                return;

            // This folder path ends with a backslash, unlike the email one, and the fax client
            // uses it for cleanup after sending.
            string strlocalpath = Path.GetTempPath() +
                    "DbWebQ\\" + 
                    m_blobvalue + @"\";

            // The OldFaxClient setting passes the request argument unquoted; otherwise the whole
            // argument is wrapped in double quotes so that a path containing spaces reaches the
            // program as one argument.
            if (m_dbinisettings.OldFaxClient == true)
            {
                TryShellFaxProcess("Fax Document",
                    strexec, "RQ:" + strreqfilename, strlocalpath);
                return;
            }

            TryShellFaxProcess("Fax Document",
                    strexec, "\"RQ:" + strreqfilename + "\"", strlocalpath);
        }

        /// <summary>
        /// Starts a FaxSendClient's Send on a new thread with the program path and arguments. The
        /// client also gets the DeletePostFax flag and the folder to clear. Only failures while
        /// building the client or starting the thread reach this catch.
        /// </summary>
        private void TryShellFaxProcess(string title, string appname, string arguments, string localpath)
        {
            try
            {
                FaxSendClient faxclient =
                    new FaxSendClient(
                    title,
                    appname,
                    arguments);
                faxclient.DeleteFiles = m_dbinisettings.DeletePostFax;
                faxclient.Folder = localpath;
                Thread threadProcessClient = new Thread(new ThreadStart(faxclient.Send));
                threadProcessClient.Start();
            }
            catch (Exception excp)
            {
                MessageBox.Show("Failed to execute SolviFen Client. " + excp.ToString(),
                    title,
                    MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Writes the fax program's request file: two header lines, a line for each non-empty
        /// contact field, a subject line (with a fixed fallback) and a cover-sheet line. Then comes
        /// one "+"-prefixed line per attachment path and a closing "###" line. Returning from
        /// inside the using block still disposes the writer, so the file is flushed and closed
        /// before the caller launches the program.
        /// </summary>
        private bool GenerateRequestFile(
            string filename,
            List<string> attachments,
            string faxname, string faxnumber,
            string company,
            string subject)
        {
            try
            {
                using (StreamWriter sw = File.CreateText(filename))
                {
                    sw.WriteLine("REQ:DbQuery"); // task name - DbArchive Query
                    sw.WriteLine(":Fax DbArchive Files");
                    // Empty contact fields produce no line at all rather than an empty one, so the
                    // program only sees fields that have values.
                    if (string.IsNullOrEmpty(faxname) == false)
                        sw.WriteLine("c" + faxname);
                    if (string.IsNullOrEmpty(faxnumber) == false)
                        sw.WriteLine("n" + faxnumber);
                    if (string.IsNullOrEmpty(company) == false)
                        sw.WriteLine("b" + company);
                    if (string.IsNullOrEmpty(subject) == false)
                        sw.WriteLine("a" + subject);
                    else
                        sw.WriteLine("aDbArchive Files as Requested");
                    sw.WriteLine("hzzz"); // generate coversheet
                    foreach (string strfaxattach in attachments)
                    {
                        sw.WriteLine("+" + strfaxattach);
                    }
                    sw.WriteLine("###");
                    return true;
                }
            }
            catch (Exception excp)
            {
                LogMessage("Request file failed " + excp.ToString());
                MessageBox.Show("Unable to create fax request file", "Fax", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }
        }

        /// <summary>
        /// Fetches the document's annotations with GETANNOTATIONS at most once per document. The
        /// m_annotationsdownloaded flag is set only after a successful load, so a server error
        /// leaves it false and the next call retries.
        /// </summary>
        private void DownloadAnnotations()
        {
            string strhttpcall = "";

            if (AnnotationsEnabled() == false)
                return;

            if (m_annotationsdownloaded == true)
                return;

            strhttpcall = m_dbwebqhosturl +
                m_dbwebqurl + "?" +
                m_dbqcmdname + "=GETANNOTATIONS" +
                "&" +
                m_sidname + "=" + m_sidvalue + "&" +
                m_blobname + "=" + m_blobvalue;

            LogMessage(strhttpcall);

            string data = ReadURLData(strhttpcall, "Download Annotations", m_dbinisettings.HTMLCharSet);

            if (IsServerProcessError(data, "Download Annotations") == true)
                return;

            LogMessage("Annotations Downloaded");

            // The raw reply is handed to m_annotations for parsing, and only then is the flag set,
            // so a parse exception also leaves the download to be retried.
            m_annotations.LoadAnnotations(data);
            m_annotationsdownloaded = true;
        }

        /// <summary>
        /// Takes everything after the first 10 characters of the session id as the user name. For
        /// example, a 14-character id yields its last 4 characters. An id of 10 characters or fewer
        /// gives the placeholder "!UNATTAINED".
        /// </summary>
        private string GetUserName()
        {
            string strname = "";

            if (m_sidvalue.Length > 10)
                strname = m_sidvalue.Substring(10);

            if (string.IsNullOrEmpty(strname))
                strname = "!UNATTAINED";

            return strname;
        }

        /// <summary>
        /// Both display controls route deletions to the same handler, so annotation bookkeeping is
        /// identical for either viewer.
        /// </summary>
        void dbBlobDisplay1_AnnotationDeleted(Annotation annot, int annotidx)
        {
            Viewer_AnnotationDeleted(annot, annotidx);
        }

        void dbBlobDisplay2_AnnotationDeleted(Annotation annot, int annotidx)
        {
            Viewer_AnnotationDeleted(annot, annotidx);
        }
        
        /// <summary>
        /// Finds the document annotation that backs the deleted graphic and marks it dirty and
        /// deleted instead of removing it, so SaveAnnotations can still act on it. A graphic with
        /// no matching entry is ignored. The list view is refreshed after saving.
        /// </summary>
        void Viewer_AnnotationDeleted(Annotation annot, int annotidx)
        {
            Console.WriteLine("uctlImageViewer1_AnnotationDeleted on " + annot.Name);
            DocumentAnnotation docannot;

            docannot = m_annotations.FindByGraphicalData(annot);
            if (docannot == null)
                return;

            docannot.IsDirty = true;
            docannot.IsDeleted = true;

            SaveAnnotations();
            RefreshVisibleAnnotListView();
        }

        void dbBlobDisplay1_AnnotationEdited(Annotation annot, int annotidx)
        {
            Viewer_AnnotationEdited(annot, annotidx);
        }

        void dbBlobDisplay2_AnnotationEdited(Annotation annot, int annotidx)
        {
            Viewer_AnnotationEdited(annot, annotidx);
        }

        /// <summary>
        /// An edit only marks the matching annotation dirty, then saves and refreshes the list, the
        /// same sequence as a deletion but without the deleted flag.
        /// </summary>
        void Viewer_AnnotationEdited(Annotation annot, int annotidx)
        {
            Console.WriteLine("???????????????? uctlImageViewer1_AnnotationEdited on " + annot.Name);
            DocumentAnnotation docannot;

            docannot = m_annotations.FindByGraphicalData(annot);
            if (docannot == null)
                return;

            docannot.IsDirty = true;

            SaveAnnotations();
            RefreshVisibleAnnotListView();
        }

        /// <summary>
        /// Each viewer keeps its own flag, so drawing a zoom region in one display marks only that
        /// viewer's zoom to be kept.
        /// </summary>
        void dbBlobDisplay1_ZoomRegionDrawn()
        {
            m_v1preservezoom = true;
        }

        void dbBlobDisplay2_ZoomRegionDrawn()
        {
            m_v2preservezoom = true;
        }
    }
}
