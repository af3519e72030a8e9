using System;
using System.Text;
using System.IO;

using DbCapCommon;



namespace RalneMex
{
    public class Common
    {

        //--------------------------------------------------------------------------------------------------
        // Helpers for reading from EDM files
        //--------------------------------------------------------------------------------------------------
        public static string ReadLine(StreamReader sr)
        {
            // Reads one line of IO file, or throws expection
            string strline;
            // A null from ReadLine means end of stream, so a missing line is an error here rather
            // than an empty result.
            strline = sr.ReadLine();
            if (strline == null)
                throw new Exception("Read operation failed");
            return strline;
        }

        public static void ReadExpectedMultipleStrings(StreamReader sr, ref string[] strvalues, int ncount)
        {
            // Parses multiple list of strings per line, separated by colons. Tag and first value is ignored
            // Throws exception on IO error or bad data format
            string strinput;
            strinput = ReadLine(sr);
            ParseExpectedMultipleStrings(strinput, ref strvalues, ncount);
        }

        /// <summary>
        /// Expects "TAG:v1:...:vn" with exactly ncount fields after the tag, so "TAG:a:b" with
        /// ncount 2 gives strvalues {"a","b"}. A value holding a colon changes the count and is
        /// rejected. Empty fields are kept as empty strings. strvalues must have at least ncount
        /// slots.
        /// </summary>
        public static void ParseExpectedMultipleStrings(string strinput, ref string[] strvalues, int ncount)
        {
            // Parses multiple list of strings per line, separated by colons. Tag and first value is ignored
            // Throws exception on IO error or bad data format
            string[] strparsed;
            const char chrdelim = ':';

            strparsed = strinput.Split(new char[] { chrdelim });
            // The line is split before this check, so a null line throws first.
            if (ncount < 1) throw new Exception("Invalid multi-string count.");
            if (strparsed.Length != (ncount + 1)) throw new Exception("Data format on multi-string parse.");
            for (int i = 1; i < (ncount + 1); i++)
            {
                strvalues[i - 1] = strparsed[i];
            }
        }

        // Overloaded for number

        public static void ReadExpectedMultipleNumbers(StreamReader sr, ref int[] nvalues, int ncount)
        {
            // Parses multiple list of numbers per line, separated by colons. Tag and first value is ignored
            // Throws exception on IO error or bad data format
            string strinput;
            strinput = ReadLine(sr);
            ParseExpectedMultipleNumbers(strinput, ref nvalues, ncount);
        }

        /// <summary>
        /// Same layout as the string form, so "TAG:3:7" with ncount 2 gives {3,7}. Parsing uses the
        /// current culture. If a later field fails, earlier slots of nvalues are already
        /// overwritten.
        /// </summary>
        public static void ParseExpectedMultipleNumbers(string strinput, ref int[] nvalues, int ncount)
        {
            // Parses multiple list of numbers per line, separated by colons. Tag and first value is ignored
            // Throws exception on IO error or bad data format
            int nvalue = 0;
            string[] strparsed;
            const char chrdelim = ':';

            strparsed = strinput.Split(new char[] { chrdelim });
            if (ncount < 1) throw new Exception("Invalid multi-number count.");
            if (strparsed.Length != (ncount + 1)) throw new Exception("Data format on multi-number parse.");
            for (int i = 1; i < (ncount + 1); i++)
            {
                if (!int.TryParse(strparsed[i], out nvalue))
                    throw new Exception("Data format on multi-number parse.");
                nvalues[i - 1] = nvalue;
            }
        }




        public static int ReadExpectedSingleNumber(StreamReader sr)
        {
            // Looking for an EDM file line that contains a tag labels followed by single number,
            // separated by single colon. Thow exceptions if any anomalies.
            string strinput;
            strinput = ReadLine(sr);
            return ParseExpectedSingleNumber(strinput);
        }

        public static int ParseExpectedSingleNumber(string strinput)
        {

            // Looking for an EDM file line that contains a tag labels followed by single number,
            // separated by single colon. Thow exceptions if any anomalies.
            int nvalue;
            int nlength;
            int ndelim1;
            string strvalue;
            const string cdelim = ":";

            nvalue = 0;
            nlength = strinput.Length;
            ndelim1 = strinput.IndexOf(cdelim);
            // A colon at index 0 means there is no tag, and a colon at the end means there is no
            // value. Both are rejected.
            if (ndelim1 <= 0 || ndelim1 == (nlength - 1)) throw new Exception("Data format on single number parse.");
            // Everything after the first colon is the value: "COUNT:12" gives 12, but "COUNT:1:2"
            // fails to parse.
            strvalue = strinput.Substring(ndelim1 + 1);
            if (!int.TryParse(strvalue, out nvalue))
                throw new Exception("Data format on single number parse.");
            return nvalue;
        }



        public static string ReadSingleString(StreamReader sr)
        {
            // Looking for an EDM file line that contains a tag labels followed by single string
            string strinput;
            strinput = ReadLine(sr);
            return ParseSingleString(strinput);
        }


        /// <summary>
        /// Unlike ReadExpectedSingleString, an empty value is allowed: "TAG:" returns an empty
        /// string. The value keeps any later colons.
        /// </summary>
        public static string ParseSingleString(string strinput)
        {
            // Looking for an EDM file line that contains a tag labels followed by single string,
            // separated by single colon. Thow exceptions if any anomalies.
            int nlength;
            int ndelim1;
            string strvalue;
            const string cdelim = ":";

            nlength = strinput.Length;
            ndelim1 = strinput.IndexOf(cdelim);
            if (ndelim1 <= 0) throw new Exception("Data format on single number parse.");
            strvalue = string.Empty;
            if (ndelim1 < (nlength - 1))
                strvalue = strinput.Substring(ndelim1 + 1);
            return strvalue;
        }


        public static string ReadExpectedSingleString(StreamReader sr)
        {
            // Looking for an EDM file line that contains a tag labels followed by single string,
            // separated by single colon. Thow exceptions if any anomalies.
            int ndelim1;
            int nlength;
            string strinput;
            string strvalue;
            const string cdelim = ":";

            strinput = ReadLine(sr);
            nlength = strinput.Length;
            ndelim1 = strinput.IndexOf(cdelim);
            // An empty value is rejected here, unlike in ParseSingleString.
            if (ndelim1 <= 0 || ndelim1 == (nlength - 1)) throw new Exception("Data format on single number parse.");
            strvalue = strinput.Substring(ndelim1 + 1);
            return strvalue;
        }






        //--------------------------------------------------------------------------------------------------
        // Helpers for writing to EDM files
        //--------------------------------------------------------------------------------------------------
        public static string ConvertToFilePath(string strvalue)
        {
            char ch;
            int ival = 0;
            StringBuilder sbfilename = new StringBuilder();

            for (int i = 0; i < strvalue.Length; i++)
            {
                if (i > 0 && (i % 2) == 0) sbfilename.Append('\\');
                ch = strvalue[i];
                ival = (int)ch;
                sbfilename.Append(ch);
            }
            return sbfilename.ToString();
        }


        // Logs the state of the queue entry and of the document.

        public static void LogDocumentState(string username, QueueEntry queueentry, Document document)
        {
            string strdocid;
            int ndbcstate = 0;
            bool breject = false;
            int ndstatus;
            string strdstatusmessage;

            strdocid = string.Empty;
            ndbcstate = 0;
            ndstatus = 0;
            strdstatusmessage = string.Empty;
            breject = false;

            // With neither object there is nothing to log. With only one, the other's fields are
            // logged as 0, empty or false.
            if (queueentry == null && document == null) return;

            if (queueentry != null)
            {
                strdocid = queueentry.DocId;
                ndbcstate = queueentry.DBCState;
                breject = queueentry.Reject;
            }
            if (document != null)
            {
                ndstatus = document.Status;
                strdstatusmessage = document.StatusMessage;
            }

            Globals.LogServerEvent(username, 
            string.Format("docid:{0}, dbcstate:{1}, datastate:{2}, datastatemsg:{3} on hold/reject:{4}", 
            strdocid, ndbcstate, ndstatus, strdstatusmessage, breject), false, 2);
        }

        // --------------------------------------------------------- end of class

    }
}
