/*
 * Parses a mail log, read line by line, into a list of MailInfo records while keeping the raw text
 * in LogFileInfos. The first character of each line is a tag from ConstantData. A '+' line starts
 * a new record whose header GetLogHeader cuts into fixed columns, with GetMonth turning the month
 * name into a number. Tagged lines then fill that record, and a '-' line trims and stores it.
 * Parsing stops at the first empty line or at end of stream, and any exception makes ListMail
 * return null.
 */
using System;
using System.Text;
using System.IO;
using System.Collections.Generic;
using System.Windows.Forms;
using LogMail = Infragistics.Win.UltraWinGrid.UltraGrid;

namespace DbMailAdmin.Forms
{
    /// <summary>
    /// This element  represents the logFileMaager
    /// </summary>
    public class LogFileManager
    {
        /// <summary>
        /// Replaced by a new builder at the start of every ListMail call and filled with each line
        /// read, including the final empty one; null until the first call.
        /// </summary>
        private StringBuilder logFileInfos = null;

        public StringBuilder LogFileInfos
        {
            get { return this.logFileInfos; }
        }

        /// <summary>
        /// Get Mail Information from log mail file
        /// </summary>
        private MailInfo GetMailInfo()
        {
            // Returns a fresh MailInfo with nothing read from the log.
            return new MailInfo();
        } 

        /// <summary>
        /// List the mail from log file 
        /// </summary>
        public List<MailInfo> ListMail(StreamReader stream)
        {
            try
            {
                this.logFileInfos = new StringBuilder();
                string strNextLine = string.Empty;
                List<MailInfo> listMailInfo = new List<MailInfo>();
                MailInfo mailInfoTemporary = null;
                // Each pass reads one line. The loop ends at the first empty line or at end of
                // stream, where ReadLine returns null, so a blank line inside the log stops
                // parsing there.
                do
                {
                    strNextLine = stream.ReadLine();
                    this.logFileInfos.AppendLine(strNextLine);
                    if (!string.IsNullOrEmpty(strNextLine))
                    {
                        // Get the Mail Header
                        if (strNextLine.StartsWith(ConstantData.PLUS))
                        {
                            LogHeader headerMail = new LogHeader();
                            // The '+' tag and one separator character are cut before the header is
                            // parsed; a short or malformed header makes GetLogHeader throw, which
                            // ends the whole call with null.
                            headerMail = this.GetLogHeader(strNextLine.Substring(2));
                            mailInfoTemporary = new MailInfo();
                            if (headerMail != null)
                                mailInfoTemporary.LogMailHeader = headerMail;
                            mailInfoTemporary.ReceivedDate = headerMail.ReadDate;
                            // Status code 0 means sent; any other value, such as "00FF" read as
                            // 255, marks the mail as failed.
                            if (headerMail.StatusCode == 0)
                            {
                                mailInfoTemporary.SentStatus = true;
                            }
                            else
                            {
                                mailInfoTemporary.SentStatus = false;
                            }
                        }
                        // Tagged lines before any '+' line find mailInfoTemporary null and throw,
                        // so the call returns null. A repeated F or S line overwrites the earlier
                        // value. T, C, B and A lines accumulate with a trailing ';', so "T a" and
                        // "T b" give "a;b;".
                        if (strNextLine.StartsWith(ConstantData.MAIL_FROM))
                        {
                            mailInfoTemporary.From = strNextLine.Substring(2);
                        }
                        if (strNextLine.StartsWith(ConstantData.MAIL_TO))
                        {
                            mailInfoTemporary.To = mailInfoTemporary.To + strNextLine.Substring(2) + ";";
                        }
                        if (strNextLine.StartsWith(ConstantData.MAIL_CC))
                        {
                            mailInfoTemporary.Cc = mailInfoTemporary.Cc + strNextLine.Substring(2) + ";";
                        }
                        if (strNextLine.StartsWith(ConstantData.MAIL_BCC))
                        {
                            mailInfoTemporary.Bcc = mailInfoTemporary.Bcc + strNextLine.Substring(2) + ";";
                        }
                        if (strNextLine.StartsWith(ConstantData.ATTACHMENT_FILE))
                        {
                            mailInfoTemporary.Attachment = mailInfoTemporary.Attachment + strNextLine.Substring(2) + ";";
                        }

                        if (strNextLine.StartsWith(ConstantData.MAIL_SUBJECT))
                        {
                            mailInfoTemporary.Subject = strNextLine.Substring(2);
                        }
                        // Information keeps the whole line, tag included, and its trailing ';' is
                        // not trimmed when the record closes.
                        if (strNextLine.StartsWith(ConstantData.EXCLAMATION) || strNextLine.StartsWith(" "))
                        {
                            mailInfoTemporary.Information = mailInfoTemporary.Information + strNextLine + ";";
                        }

                        // Get the last line of a mail header.
                        if (strNextLine.StartsWith(ConstantData.MINUS))
                        {

                            // A '-' line trims the last ';' from the four accumulated lists and
                            // adds the record; a record opened by '+' but never closed by '-' is
                            // not added.
                            if (mailInfoTemporary.To != null && mailInfoTemporary.To.EndsWith(";"))
                                mailInfoTemporary.To = mailInfoTemporary.To.Substring(0, mailInfoTemporary.To.Length - 1);
                            if (mailInfoTemporary.Attachment != null && mailInfoTemporary.Attachment.EndsWith(";"))
                                mailInfoTemporary.Attachment = mailInfoTemporary.Attachment.Substring(0, mailInfoTemporary.Attachment.Length - 1);
                            if (mailInfoTemporary.Cc != null && mailInfoTemporary.Cc.EndsWith(";"))
                                mailInfoTemporary.Cc = mailInfoTemporary.Cc.Substring(0, mailInfoTemporary.Cc.Length - 1);
                            if (mailInfoTemporary.Bcc != null && mailInfoTemporary.Bcc.EndsWith(";"))
                                mailInfoTemporary.Bcc = mailInfoTemporary.Bcc.Substring(0, mailInfoTemporary.Bcc.Length - 1);
                            listMailInfo.Add(mailInfoTemporary);
                        }
                    }
                    else
                    {
                        break;
                    }
                }
                while (true);             
                return listMailInfo;
            }
            catch (Exception exp)
            {
                // Any exception during reading or parsing discards the records gathered so far,
                // while LogFileInfos keeps the lines read up to that point.
                return null;
            }
        }

        /// <summary>
        /// Get the header of a mail from log file
        /// </summary>
        private LogHeader GetLogHeader(string headerLine)
        {
            // headerLine is the log line without its first two characters. Columns 10–18 are kept
            // whole as RealStatusCode, and the last four of them, 15–18, are read as hex digits,
            // so "00FF" gives 255. The date text starts at column 20 in the form "Www Mmm dd
            // hh:mm:ss yyyy".
            LogHeader header = new LogHeader();
            // The first 10 characters represent the waiting time in minutes.
            TimeSpan waitTime = new TimeSpan(0, Convert.ToInt32(headerLine.Substring(0, 10)), 0);
            //the following 4 characters represent the status code.
            header.StatusCode = Convert.ToInt32(headerLine.Substring(15, 4), 16);

            // Remove 20 first characters
            string dateReceived = headerLine.Substring(20);
            // The following 3 characters represent the month.
            string month = dateReceived.Substring(4, 3);
            // Get the month by a number
            int intMonth = this.GetMonth(month);

            // In "Www Mmm dd hh:mm:ss yyyy" the day sits at offset 8, hour at 11, minute at 14,
            // second at 17 and year at 20, so the date text needs at least 24 characters.
            int date = Convert.ToInt32(dateReceived.Substring(8, 2));
            int hour = Convert.ToInt32(dateReceived.Substring(11, 2));
            int minute = Convert.ToInt32(dateReceived.Substring(14, 2));
            int second = Convert.ToInt32(dateReceived.Substring(17, 2));
            int year = Convert.ToInt32(dateReceived.Substring(20, 4));
            // An unknown month gives 0 from GetMonth, and the DateTime constructor then throws
            // ArgumentOutOfRangeException, as it does for any out-of-range field.
            DateTime createDate = new DateTime(year, intMonth, date, hour, minute, second);
            header.ReadDate = createDate;
            // Get the real status code from 10th to 19th 
            header.RealStatusCode = headerLine.Substring(10, 9);
            return header;
        }

        /// <summary>
        ///  Get the number of a month 
        /// </summary>
        private int GetMonth(string dateString)
        {
            // Stays 0 when the text matches none of the twelve abbreviations.
            int month = 0;
            switch (dateString)
            {
                case (ConstantData.JANUARY):
                    month = 1;
                    break;
                case (ConstantData.FEBRUARY):
                    month = 2;
                    break;
                case (ConstantData.MARCH):
                    month = 3;
                    break;
                case (ConstantData.APRIL):
                    month = 4;
                    break;
                case (ConstantData.MAY):
                    month = 5;
                    break;
                case (ConstantData.JUN):
                    month = 6;
                    break;
                case (ConstantData.JULY):
                    month = 7;
                    break;
                case (ConstantData.AUGUST):
                    month = 8;
                    break;
                case (ConstantData.SEPTEMBER):
                    month = 9;
                    break;
                case (ConstantData.OCTOBER):
                    month = 10;
                    break;
                case (ConstantData.NOVEMBER):
                    month = 11;
                    break;
                case (ConstantData.DECEMBER):
                    month = 12;
                    break;
            }
            return month;
        }

        /// <summary>
        /// Reads consecutive lines that start with a space or '!', keeps each from its third
        /// character, and joins them with ';' without a trailing one. So " a", "!b" and then "F x"
        /// give "a;b". The first line that does not match is read and consumed as well.
        /// </summary>
        private string ReadInfoBlock(StreamReader stream)
        {
            string allLine = string.Empty;
            string strReadLine = string.Empty;
            do
            {
                allLine = stream.ReadLine();
                if (allLine.StartsWith(" ") || allLine.StartsWith(ConstantData.EXCLAMATION))
                    strReadLine = strReadLine + allLine.Substring(2) + ";";
                else
                {
                    break;
                }
            }
            while (true);
            // Removes only the final ';', since a non-empty result always ends with one.
            if (strReadLine != string.Empty && strReadLine.EndsWith(";"))
                strReadLine = strReadLine.Remove(strReadLine.LastIndexOf(";"));
            return strReadLine.ToString();
        }
    }
}
