using System;
using System.ServiceModel;
using System.Runtime.Remoting;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Windows.Forms;
using System.Data.SqlClient;

namespace DbCapCommon
{
  public class Globals
  {
    // Class, Public and Private Variables
    private static string m_serverprocessname = "";
    private static string m_loglevel = "";  // Numeric log level, blank or invalid values are treated as 0

    // Public Constants
    public const int LogLevel1 = 1;
    public const int LogLevel2 = 2;

    // Field data types (profile field and tag DataType).
    public const int DBCS_DT_NUMERIC = 2;
    public const int DBCS_DT_DATE_DEFAULT = 3;
    public const int DBCS_DT_AMOUNT_EURO = 4;
    public const int DBCS_DT_DATE_DDMMYYYY = 100;
    public const int DBCS_DT_DATE_MMDDYYYY = 101;
    public const int DBCS_DT_DATE_YYYYMMDD = 102;
    public const int DBCS_DT_DATE_FR = 103;
    public const int DBCS_DT_DATE_PT = 104;
    public const int DBCS_DT_DATE_ES = 105;
    public const int DBCS_DT_DATE_DE = 106;
    public const int DBCS_DT_DATE_IT = 107;
    public const int DBCS_DT_NUMERIC_1000EURO = 200;
    public const int DBCS_DT_NUMERIC_XXYY = 300;

    // Client versions from which the server sends patterns (105) and leaves dates unconverted (106).
    public const int CLIENT_VERSION_EXTENDED_API = 105;
    public const int CLIENT_VERSION_SUPPRESS_DATE_SERVER_CONVERSION = 106;

    // Strings in a tag's data array (Tag.GetData) before its option items; anchor category when none.
    public const int DOCTAG_DATA_ITEM_NUMBER = 33;
    public const int DB_CAT_UNSPECIFIED = 0;

    // Class Functions

    // Public Properties
    public static string ServerProcessName
    {
      // Appended to the server log file names; when empty, the undated server file is just ".log".
      get { return m_serverprocessname; }
      set { m_serverprocessname = value; }
    } //ServerProcessName

    /// <summary>
    /// Parsed on every LogServerEvent call, so a change applies to the next event. Events above
    /// this level, such as LogLevel2 when this is "1", are left out of the file, and out of the
    /// console unless balwaysstdout is set.
    /// </summary>
    public static string LogLevel
    {
      get { return m_loglevel; }
      set { m_loglevel = value; }
    } // LogLevel

    // ---------------------------------------------------------------------------
    // FUNCTION: AppendTrailingDirSeparators
    // 
    // This accepts a file path and checks for and appends and additional trailing
    // directory separator character if nessesary.  The modafien path string is
    // passed back
    // ---------------------------------------------------------------------------

    public static void AppendTrailingDirSeparators(ref string strpath)
    {
      // An empty path stays empty rather than becoming a lone backslash.
      if (strpath.Length > 0)
      {
        // Only '\' counts as a separator, so a path ending in '/' still gets a '\' appended.
        if (strpath.Substring(strpath.Length - 1, 1) != "\\")
          strpath = strpath + "\\";
      } // if Len(strPath)
    } // AppendTrailingDirSeparators

    // ---------------------------------------------------------------------------
    // FUNCTION: NextValue
    // 
    // This parses a string and returns the next string up until the next line feed
    // ---------------------------------------------------------------------------
    public static bool NextValue(ref string strparse, ref string value)
    {
      int thepos;

      // Returns false only once the input is used up. The last segment sets strparse to null, so
      // "a\nb" yields "a", then "b", then false. An empty string still yields one empty value.
      if (strparse == null)
        return false;

      thepos = strparse.IndexOf("\n");

      if (thepos >= 0)
      {
        // Only '\n' splits, so in CRLF text each value keeps its trailing '\r'.
        value = strparse.Substring(0, thepos);
        strparse = strparse.Substring(thepos + 1);
      }
      else
      {
        value = strparse;
        strparse = null;
      }

      return true;
    } // NextValue

    // ---------------------------------------------------------------------------
    // FUNCTION: GetSwitch
    // 
    // This function accepts a switch (and value) and parses the given argument
    // list for the switch/value. This function returns the value of the located
    // switch. For example
    // 
    // Code
    // ////////////////////////////////////////
    // strSwitchValue = Globals.GetSwitch(strArgs, "-port", false)  // note case insensitive matching
    // <--returns "666"
    // Endcode
    // 
    // ---------------------------------------------------------------------------
    public static string GetSwitch(string[] args, string name, bool bcomparecase)
    {
      // The switch and its value are one token, e.g. "-port666" for name "-port". The first
      // matching argument that has a value wins, and null means none matched.
      string value = null;
      string str = null;

      int argslen;
      string str1 = null;

      bool islegacyswitch = false; // This gives an exception for V1DBCapService -stateless instead of V1DBCapService -s 2

      foreach (string item in args)
      {
        islegacyswitch = false;

        // A bare switch with nothing after it is never matched, so "-port" "666" given as two
        // arguments returns null.
        if (item.Length > name.Length)
        {
          if (bcomparecase)
          {
            str1 = name;
            str = item.Substring(0, name.Length);
          }
          else
          {
            str1 = name.ToUpper();
            str = item.Substring(0, name.Length).ToUpper();
          }

          if (str1 == str)
          {
            // For "-s", arguments starting with "-state" or "-sid" are skipped, so "-stateless" is
            // not read as "-s" with the value "tateless".
            if (str1.ToUpper() == "-S")
            {
              if (item.Length >= 6)
              {
                if (item.ToUpper().Substring(0, 6).ToUpper() == "-STATE")
                  islegacyswitch = true;
              }

              if (item.Length >= 4)
              {
                if (item.ToUpper().Substring(0, 4).ToUpper() == "-SID")
                  islegacyswitch = true;
              }
            }

            if (!islegacyswitch)
            {
              argslen = str1.Length;
              value = item.Substring(argslen, item.Length - argslen);
              // Leading spaces are trimmed after the empty check, so "-port  " returns an empty
              // string rather than null.
              if (value != "")
                return value.TrimStart();
            } // if !islegacyswitch
          }
        }
      }

      return null;
    } // GetSwitch

    // ---------------------------------------------------------------------------
    // FUNCTION: FormattedErrorMessage
    // 
    // This formats Exception messages
    // ---------------------------------------------------------------------------
    public static string FormattedErrorMessage(System.Exception ex)
    {
      string str = "";
      // can turn on detailed exceptions in log
      string showstack = QuaneRo.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture\\Settings", "ShowExceptionStack", "0");
      // Only the exact value "1" adds the full exception text with stack trace and inner
      // exceptions. A missing setting defaults to "0" and gives the message alone.
      if (showstack == "1")
        str = ".NET exception, " + ex.ToString();
      else
        str = ".NET exception, " + ex.Message;
      return str;
    } // FormattedErrorMessage	

    // ---------------------------------------------------------------------------
    // PUBLIC FUNCTIONS (Converts)
    // --------------------------
    // DateGBToLocale			- Converts GB to current CurrentCulture
    // DateLocaleToGB			- Converts current CurrentCulture to GB
    // DateFormattedToAbsoluteServer	- Converts GB Sytem Date to Absolute Seconds
    // DateFormattedToAbsoluteClient	- Converts CurrentCulture System Date to Absolute Seconds
    // DateAbsoluteToFormattedClient	- Converts Absolute Seconds to CurrentCulture Date
    // DateAbsoluteToFormattedServer	- Converts Absolute Seconds to Server (GB) Date
    // NumberLocaleToGB			- Converts CurrentCulture Number to GB
    // NumberGBToLocale			- Converts GB Number to CurrentCulture
    // ---------------------------------------------------------------------------

    public static void DateGBToLocale(string strin, ref string strout)
    {
      DateTime _dtC, _dtOut;
      string _strD;
      // Reads a day-first GB date and rewrites it as a short date in the current culture, e.g.
      // "25/12/09" becomes "12/25/2009" under en-US. On any failure strout keeps the input
      // unchanged.
      _strD = strin;
      strout = strin;

      CultureInfo _gb = null;
      try
      {
        _gb = System.Globalization.CultureInfo.CreateSpecificCulture("en-GB");
      }
      catch // some users get an UnsupportedCultureException unless the local machine has been set to EN GB
      {
        // An empty name gives the invariant culture, whose own pattern is month-first, which is
        // why the pattern and separator are overwritten below.
        _gb = System.Globalization.CultureInfo.CreateSpecificCulture("");
      }

      // No Time format so use a shortdate format to get just the date out
      // Also handle the issue with the TwoDigitYearMax boundry correctness
      DateTimeFormatInfo _myDTFIGB = (DateTimeFormatInfo)_gb.DateTimeFormat.Clone();
      _myDTFIGB.ShortDatePattern = "dd/MM/yy";
      _myDTFIGB.DateSeparator = "/";
      // Two-digit years up to 69 map to 20xx and 70 onwards to 19xx: "01/02/69" is 2069,
      // "01/02/70" is 1970.
      _myDTFIGB.Calendar.TwoDigitYearMax = 2069;


      if (!DateTime.TryParse(_strD, _myDTFIGB, DateTimeStyles.None, out _dtC))
        return;

      System.Globalization.CultureInfo _c = System.Globalization.CultureInfo.CurrentCulture;
      // No Time format so use a shortdate format to get just the date out
      DateTimeFormatInfo _myDTFIclt = (DateTimeFormatInfo)_c.DateTimeFormat.Clone();
      // Also handle the issue with the TwoDigitYearMax boundry correctness
      _myDTFIclt.Calendar.TwoDigitYearMax = 2069;
      // Rebuilding from year, month and day drops any time of day that was in the input.
      try
      {
        // Create a new culture aware DateTime
        _dtOut = new DateTime(_dtC.Year, _dtC.Month, _dtC.Day, _myDTFIclt.Calendar);
      }
      catch
      {
        // Invalid day or month, not a date.
        return;
      }

      // This will format the DateTime according to the current culture.
      strout = _dtOut.ToShortDateString();
    } // DateGBToLocale

    //
    public static void DateLocaleToGB(string strin, ref string strout)
    {
      // Reverse of DateGBToLocale: parses with the current culture and writes dd/MM/yyyy with a
      // four-digit year, e.g. en-US "12/25/09" becomes "25/12/2009". Input that does not parse is
      // returned unchanged.
      DateTime _dtC, _dtOut;
      string _strD = strin;
      strout = strin;

      System.Globalization.CultureInfo _c = System.Globalization.CultureInfo.CurrentCulture;
      DateTimeFormatInfo _myDTFIclt = (DateTimeFormatInfo)_c.DateTimeFormat.Clone();
      // Same 2069 cut-off as the GB side, so a two-digit year gets the same century in both
      // directions.
      _myDTFIclt.Calendar.TwoDigitYearMax = 2069;
      if (!DateTime.TryParse(_strD, _myDTFIclt, DateTimeStyles.None, out _dtC))
        return;

      CultureInfo _gb = null;
      try
      {
        _gb = System.Globalization.CultureInfo.CreateSpecificCulture("en-GB");
      }
      catch // some users get an UnsupportedCultureException unless the local machine has been set to EN GB
      {
        _gb = System.Globalization.CultureInfo.CreateSpecificCulture("");
      }

      DateTimeFormatInfo _myDTFIGB = (DateTimeFormatInfo)_gb.DateTimeFormat.Clone();
      _myDTFIGB.ShortDatePattern = "dd/MM/yy";
      // Each '/' in the format string is replaced by this separator, so setting it keeps slashes
      // in the output.
      _myDTFIGB.DateSeparator = "/";
      _myDTFIGB.Calendar.TwoDigitYearMax = 2069;

      try
      {
        // Create a new culture aware DateTime
        _dtOut = new DateTime(_dtC.Year, _dtC.Month, _dtC.Day, _myDTFIGB.Calendar);
      }
      catch
      {
        // Invalid day or month, not a date.
        return;
      }
      // Convert the value to DateTime using GB culture to use dd/MM/yyyy format.
      strout = _dtC.ToString("dd/MM/yyyy", _myDTFIGB);
    } // DateLocaleToGB

    /// <summary>
    /// Parses a day-first GB date and replaces it with the text of V1Date.ConvertDateToSeconds.
    /// Input that does not parse is passed back unchanged.
    /// </summary>
    public static void DateFormattedToAbsoluteServer(string strfmtdata, ref string strabsdate)
    {
      double _d;
      string _str = strfmtdata;
      strabsdate = strfmtdata;

      // Convert the date GB to a .NET DateTime struct
      DateTime _dt;

      CultureInfo _gb = null;
      try
      {
        _gb = System.Globalization.CultureInfo.CreateSpecificCulture("en-GB");
      }
      catch // some users get an UnsupportedCultureException unless the local machine has been set to EN GB
      {
        _gb = System.Globalization.CultureInfo.CreateSpecificCulture("");
      }

      DateTimeFormatInfo _myDTFIGB = (DateTimeFormatInfo)_gb.DateTimeFormat.Clone();
      _myDTFIGB.ShortDatePattern = "dd/MM/yy";
      _myDTFIGB.DateSeparator = "/";
      _myDTFIGB.Calendar.TwoDigitYearMax = 2069;

      if (!DateTime.TryParse(strfmtdata, _myDTFIGB, DateTimeStyles.None, out _dt))
        return;

      // Now convert the DateTime to Absolute seconds
      _d = V1Date.ConvertDateToSeconds(_dt);
      // Written with the current culture's number format.
      strabsdate = _d.ToString();
    } // DatedataFormattedToAbsoluteServer

    /// <summary>
    /// Same as the server variant, but the input date is read in the current culture.
    /// </summary>
    public static void DateFormattedToAbsoluteClient(string strfmtdata, ref string strabsdate)
    {
      strabsdate = strfmtdata;

      // Convert the date from the Clients culture to Absolute seconds
      double _d;
      DateTime _dt;

      System.Globalization.CultureInfo _c = System.Globalization.CultureInfo.CurrentCulture;
      DateTimeFormatInfo _myDTFIclt = (DateTimeFormatInfo)_c.DateTimeFormat.Clone();
      _myDTFIclt.Calendar.TwoDigitYearMax = 2069;
      if (!DateTime.TryParse(strfmtdata, _myDTFIclt, DateTimeStyles.None, out _dt))
        return;

      _d = V1Date.ConvertDateToSeconds(_dt);
      strabsdate = _d.ToString();
    } // DateFormattedToAbsoluteClient

    /// <summary>
    /// Parses the seconds text with the current culture, then writes a current-culture short date.
    /// Text that is not a number is returned unchanged.
    /// </summary>
    public static void DateAbsoluteToFormattedClient(string strsecssince70, ref string strdatefmtd)
    {
      strdatefmtd = strsecssince70;

      // Convert the date from the Clients culture to Absolute seconds
      double _d;
      if (double.TryParse(strsecssince70, out _d))
      {
        DateTime _dt = V1Date.ConvertSecondsToDate(_d);
        // Now format the absolute seconds as a date according to the clients localised culture
        strdatefmtd = _dt.ToShortDateString();
      }
    } // DateAbsoluteToFormattedClient

    /// <summary>
    /// Always produces dd/MM/yyyy with slashes, whatever the current culture, so the stored
    /// procedure sees one layout.
    /// </summary>
    public static void DateAbsoluteToFormattedServer(string strsecssince70, ref string strdatefmtd)
    {
      strdatefmtd = strsecssince70;

      // Convert the date from the Clients culture to Absolute seconds
      double _d;
      if (double.TryParse(strsecssince70, out _d))
      {
        // Now format the absolute seconds as a date according to the servers localised culture
        // the server code normally executes under the localised client culture to get the correct format
        // date string to the Data.sql Stored procedure. The Stored procedure can assume dd/mm/yyyy representation.
        DateTime _dt = V1Date.ConvertSecondsToDate(_d);
        CultureInfo _gb = null;
        try
        {
          _gb = System.Globalization.CultureInfo.CreateSpecificCulture("en-GB");
        }
        catch // some users get an UnsupportedCultureException unless the local machine has been set to EN GB
        {
          _gb = System.Globalization.CultureInfo.CreateSpecificCulture("");
        }

        DateTimeFormatInfo _myDTFIGB = (DateTimeFormatInfo)_gb.DateTimeFormat.Clone();
        _myDTFIGB.ShortDatePattern = "dd/MM/yy";
        _myDTFIGB.DateSeparator = "/";
        _myDTFIGB.Calendar.TwoDigitYearMax = 2069;

        // Four-digit year. The 2069 cut-off above only matters when parsing and has no effect on
        // this output.
        strdatefmtd = _dt.ToString("dd/MM/yyyy", _myDTFIGB);
      }
    } // DateAbsoluteToFormattedServer

    /// <summary>
    /// Rewrites a decimal typed in the current culture as GB text with '.' as the decimal point,
    /// keeping the number of places typed. Returns false and leaves strout equal to the input in
    /// five cases: empty text, whole numbers, text without '.' or ',', text ending in one of them,
    /// and text that does not parse.
    /// </summary>
    public static bool NumberLocaleToGB(string strin, ref string strout)
    {
      strout = strin;
      double _d = 0;
      if (String.IsNullOrEmpty(strin))
        return false;

      // Check if the string is merely an Integer and therefore can not be a Number
      int _i = 0;
      // Whole numbers such as "42" are left untouched and reported as not converted.
      if (int.TryParse(strin, out _i))
        return false;

      CultureInfo _gb = null;
      try
      {
        _gb = System.Globalization.CultureInfo.CreateSpecificCulture("en-GB");
      }
      catch // some users get an UnsupportedCultureException unless the local machine has been set to EN GB
      {
        _gb = System.Globalization.CultureInfo.CreateSpecificCulture("");
      }
      CultureInfo _culture = System.Globalization.CultureInfo.CurrentCulture;
      NumberFormatInfo _cfmt = _culture.NumberFormat;

      NumberFormatInfo _gbfmt = (NumberFormatInfo)_gb.NumberFormat.Clone();

      _gbfmt.NumberDecimalSeparator = ".";
      _gbfmt.PositiveSign = "+";
      _gbfmt.NegativeSign = "-";

      // NumberStyles.Float allows a sign, decimal point and exponent but no group separators, so
      // "1.234,5" fails in a comma-decimal culture.
      if (!double.TryParse(strin, NumberStyles.Float, _cfmt, out _d))
      {
        return false;
      }

      // The place count is the length after the last '.', or after the last ',' when there is no
      // '.': "3,50" gives 2, so the output is "3.50".
      int _precision = strin.LastIndexOf('.');
      if (_precision < 0)
        _precision = strin.LastIndexOf(',');

      if (_precision < 0)
        return false;

      // A trailing separator, as in "3.", leaves no digits to count.
      if (_precision == strin.Length - 1)
        return false;

      string _strlen = strin.Substring(_precision + 1);

      string _formatstring = string.Format("F{0}", _strlen.Length);

      // Fixed-point output has no group separators and rounds to the counted places.
      strout = _d.ToString(_formatstring, _gbfmt);

      return true;
    } // NumberLocaleToGB

    /// <summary>
    /// Reverse of NumberLocaleToGB: parses with '.' as the decimal point and writes in the current
    /// culture with the same number of places, e.g. "2.75" becomes "2,75" under de-DE.
    /// </summary>
    public static bool NumberGBToLocale(string strin, ref string strout)
    {
      strout = strin;
      double _d = 0;
      if (String.IsNullOrEmpty(strin))
        return false;

      // Check if the string is merely an Integer and therefore can not be a Number
      int _i = 0;
      if (int.TryParse(strin, out _i))
        return false;

      CultureInfo _gb = null;
      try
      {
        _gb = System.Globalization.CultureInfo.CreateSpecificCulture("en-GB");
      }
      catch // some users get an UnsupportedCultureException unless the local machine has been set to EN GB
      {
        _gb = System.Globalization.CultureInfo.CreateSpecificCulture("");
      }

      NumberFormatInfo _gbfmt = (NumberFormatInfo)_gb.NumberFormat.Clone();

      _gbfmt.NumberDecimalSeparator = ".";
      _gbfmt.PositiveSign = "+";
      _gbfmt.NegativeSign = "-";

      // Group separators are not accepted, so "1,234.5" is rejected and strout keeps the input.
      if (!double.TryParse(strin, NumberStyles.Float, _gbfmt, out _d))
      {
        return false;
      }

      int _precision = strin.LastIndexOf('.');
      if (_precision < 0)
        _precision = strin.LastIndexOf(',');

      if (_precision < 0)
        return false;

      if (_precision == strin.Length - 1)
        return false;

      string _strlen = strin.Substring(_precision + 1);

      string _formatstring = string.Format("F{0}", _strlen.Length);

      // No format provider is given, so the current culture supplies the decimal separator.
      strout = _d.ToString(_formatstring);

      return true;
    } // NumberGBToLocale

    // ---------------------------------------------------------------------------
    // PUBLIC FUNCTIONS (Server Logging To File)
    // -----------------------------------------
    // LogServerMessage 		- Logs messages to the console and server log file
    // LogServerEvent 		- Logs messages up to the configured log level to the console and daily server log file
    // LogServerDebugMessage 		- Logs messages ONLY if the debug flag is set TRUE
    // LogMessageToFile		- Performs the physical file logging 
    // ---------------------------------------------------------------------------
    public static void LogServerMessage(string username, string msg)
    {
      // The user name goes before the message: ("user1", "started") logs "user1 started".
      string _message = msg;
      if (!string.IsNullOrEmpty(username))
        _message = string.Format("{1} {0}", msg, username);
      LogServerMessage(_message);
    } // LogServerMessage

    // ---------------------------------------------------------------------------

    public static void LogServerMessage(string msg)
    {
      // Always writes to the console. The file is written only when debug_dbcapcomms is 1.
      DateTime _now = DateTime.Now;

      CultureInfo _gb = null;
      try
      {
        _gb = System.Globalization.CultureInfo.CreateSpecificCulture("en-GB");
      }
      catch // some users get an UnsupportedCultureException unless the local machine has been set to EN GB
      {
        _gb = System.Globalization.CultureInfo.CreateSpecificCulture("");
      }

      string _timestr = _now.ToString("dd/MM/yyyy hh:mm:ss", _gb);

      Console.WriteLine(_timestr + " " + msg);

      int _debug = QuaneRo.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture Server\\Default", "debug_dbcapcomms", 0);
      if (_debug != 1)
        return;

      string _server_logfile = "";
      string strDir = QuaneRo.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture Server\\Default", "QueueDir", "");
      if (!strDir.EndsWith("\\"))
        strDir += "\\";
      // One undated file per process, QueueDir\<ServerProcessName>.log, appended to across days.
      _server_logfile = strDir + m_serverprocessname + ".log";

      LogMessageToFile(_server_logfile, (_timestr + " " + msg));

    } // LogServerMessage

    // ---------------------------------------------------------------------------
    // LogServerEvent
    //
    // used to handle logging of different levels of detail
    // messages with an action level up to the configured log level are written
    // to the console and to the daily log file in the "logs" subfolder

    public static void LogServerEvent(string msg, bool balwaysstdout = false, int nactionlevel = LogLevel1)
    {
      LogServerEvent("", msg, balwaysstdout, nactionlevel);
    }
    /// <summary>
    /// Console output happens when balwaysstdout is set or nactionlevel is at most the configured
    /// level. The daily file only uses the level test, so balwaysstdout never forces a file entry.
    /// </summary>
    public static void LogServerEvent(string username, string msg, bool balwaysstdout, int nactionlevel = LogLevel1)
    {
      int _loglevel = 0;
      int _logvalue = 0;
      string _timestr = "",  _logfile = "";
      bool _logfiledircex = true;

      DateTime _now = DateTime.Now;

      System.Globalization.CultureInfo _gb = null;
      try
      {
        _gb = System.Globalization.CultureInfo.CreateSpecificCulture("en-GB");
      }
      catch // some users get an UnsupportedCultureException unless the local machine has been set to EN GB
      {
        _gb = System.Globalization.CultureInfo.CreateSpecificCulture("");
      }

      _timestr = _now.ToString("dd/MM/yyyy hh:mm:ss", _gb);

      // Daily file name is the date first, then the process name: on 25 Dec 2009 with process
      // "Svc" it is "25122009Svc.log" under QueueDir\logs.
      string _server_logfile = _now.ToString("ddMMyyyy", _gb);

      if (!string.IsNullOrEmpty(username))
      {
        msg = string.Format("{1} {0}", msg, username);
      }

      // A blank or non-numeric LogLevel counts as 0, so only events at level 0 or below are
      // written.
      if (int.TryParse(m_loglevel, out _loglevel))
      {
        _logvalue = _loglevel;
      } // if actionlevel
      else
      {
        _logvalue = 0;
      }

      if (balwaysstdout)        // this value is set to false unless highly abnormal errors
        Console.WriteLine(_timestr + " " + msg);
      else
      {
        if (nactionlevel <= _logvalue)
          Console.WriteLine(_timestr + " " + msg);
      } // if serverlogin

      string _server_logdir = QuaneRo.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture Server\\Default", "QueueDir", "");
      if (!_server_logdir.EndsWith("\\"))
        _server_logdir += "\\";
      _server_logdir += "logs\\";

      if (!Directory.Exists(_server_logdir))
      {
        // If the folder cannot be created, the console line has still been written and only the
        // file entry is dropped.
        _logfiledircex = TryCreateDirectory(_server_logdir);
      }
      _logfile = _server_logdir + _server_logfile + m_serverprocessname + ".log";

      if (_logfiledircex)  // we report to standard out our problem but can no longer report to the log
      {
        if (nactionlevel <= _logvalue)
          LogMessageToFile(_logfile, (_timestr + " " + msg));
      } //if _logfiledircex

    } // LogServerEvent

    // ---------------------------------------------------------------------------
    public static bool TryCreateDirectory(string folder)
    {
      // CreateDirectory also builds missing parent folders and succeeds when the folder already
      // exists. Any exception becomes false.
      try
      {
        Directory.CreateDirectory(folder);
        return true;
      }
      catch
      {
        return false;
      }
    } // TryCreateDirectory 

    // ---------------------------------------------------------------------------
    private static bool ClientLoggingEnabled()
    {
      // The per-user setting wins over the machine one. The machine value is read only when the
      // user value is missing or empty, so a user "0" turns logging off even when the machine has
      // "1".
      string _debug = QuaneRo.RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\ElviRa\\DbCapture\\Settings", "debug", "");
      if (String.IsNullOrEmpty(_debug))
        _debug = QuaneRo.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture\\Settings", "debug", "");
      if (String.IsNullOrEmpty(_debug))
        return false;

      // Only "1" or "true" in any letter case enables logging.
      if (_debug == "1" || _debug.ToUpper() == "TRUE")
        return true;
      else
        return false;
    } // ClientLoggingEnabled

    // ---------------------------------------------------------------------------
    public static void LogClientIds()
    {
      if (ClientLoggingEnabled())
      {
        // Writes one line naming machine, Windows account, process id and session, which ties
        // later entries in the shared daily file to this process.
        Process currentProcess = System.Diagnostics.Process.GetCurrentProcess();
        int procId = currentProcess.Id;
        int sessId = currentProcess.SessionId;
        LogClientDebugMessage(
          "Machine=" + Environment.MachineName +
          " WinDomain=" + Environment.UserDomainName +
          " WinUser=" + Environment.UserName +
          " Pid=" + procId +
          " SessionId=" + sessId
          );
      }
    } // LogClientIds


    // ---------------------------------------------------------------------------
    public static void LogClientDebugMessage(string msg)
    {
      bool _directoryexists = true;
      if (!ClientLoggingEnabled()) // check reg entries have been set up for "debug" logging
        return;

      // log location for client is in entirely different folder to the server
      // log locations is "Temp\DbCapture\logs\*DbCapClient.log"
      // contrast with the server log location "<QueueDir>\logs"

      DateTime _now = DateTime.Now;

      System.Globalization.CultureInfo _gb = null;
      try
      {
        _gb = System.Globalization.CultureInfo.CreateSpecificCulture("en-GB");
      }
      catch // some users get an UnsupportedCultureException unless the local machine has been set to EN GB
      {
        _gb = System.Globalization.CultureInfo.CreateSpecificCulture("");
      }

      string _timestr = _now.ToString("dd/MM/yyyy hh:mm:ss", _gb);
      string _client_logfile_prefix = _now.ToString("ddMMyyyy", _gb);

      string _client_logfolder = "";
      string _client_logfile = "";

      // GetTempPath already ends with a separator, so the folder is appended directly. The file is
      // daily, e.g. "25122009DbCapClient.log".
      _client_logfolder = Path.GetTempPath() + @"DbCapture\logs\";
      if (!Directory.Exists(_client_logfolder))
        _directoryexists = TryCreateDirectory(_client_logfolder);

      _client_logfile = _client_logfolder + _client_logfile_prefix + "DbCapClient.log";

      if (_directoryexists)
        LogMessageToFile(_client_logfile, (_timestr + " " + msg));

    } // LogClientDebugMessage

    // ---------------------------------------------------------------------------
    public static void LogServerDebugMessage(string username, string msg)
    {
      // Checking the flag here keeps the message off the console too; LogServerMessage on its own
      // would print it regardless.
      int _debug = QuaneRo.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture Server\\Default", "debug_dbcapcomms", 0);
      if (_debug != 1)
        return;

      LogServerMessage(username, msg);
    } // LogServerDebugMessage

    // ---------------------------------------------------------------------------
    public static void LogServerDebugMessage(string msg)
    {
      // As in the overload above, nothing is printed unless the flag is 1.
      int _debug = QuaneRo.RegEdit.GetSetting("HKEY_LOCAL_MACHINE\\SOFTWARE\\ElviRa\\DbCapture Server\\Default", "debug_dbcapcomms", 0);
      if (_debug != 1)
        return;

      LogServerMessage(msg);
    } // LogServerDebugMessage

    // ---------------------------------------------------------------------------
    public static void LogMessageToFile(string filename, string message)
    {
      try
      {
        // Creates the file if missing and appends one CRLF-terminated line. Any failure, including
        // a missing folder, is swallowed so logging never throws into the caller.
        File.AppendAllText(filename, message + "\r\n");
      }
      catch (Exception)      // have no log 
      {
      } // try
    } // LogMessageToFile

    // ---------------------------------------------------------------------------
    public static bool TryGetFileStampVer(string strin, ref double dblvalue)
    {
      dblvalue = 0;
      string _strn = "";

      if (string.IsNullOrEmpty(strin))
        return false;

      // Surrounding double quotes are removed first. Then the first three characters are dropped
      // and the rest is parsed with '.' as the decimal point, so a quoted ABC1.25 gives 1.25.
      strin = strin.Trim(new char[] { '"' });

      // Three characters or fewer leave nothing to parse.
      if (strin.Length <= 3)
        return false;

      _strn = strin.Substring(3);

      System.Globalization.CultureInfo _gb = null;
      try
      {
        _gb = System.Globalization.CultureInfo.CreateSpecificCulture("en-GB");
      }
      catch // some users get an UnsupportedCultureException unless the local machine has been set to EN GB
      {
        _gb = System.Globalization.CultureInfo.CreateSpecificCulture("");
      }

      NumberFormatInfo _gbfmt = (NumberFormatInfo)_gb.NumberFormat.Clone();

      _gbfmt.NumberDecimalSeparator = ".";
      _gbfmt.PositiveSign = "+";
      _gbfmt.NegativeSign = "-";

      // On failure TryParse sets dblvalue to 0.
      if (!double.TryParse(_strn, NumberStyles.Float, _gbfmt, out dblvalue))
      {
        return false;
      }

      return true;
    } // TryGetFileStampVer

    // ---------------------------------------------------------------------------
    public static bool TryGetFilenameFromPath(string strpath, ref string name)
    {
      name = "";

      try
      {
        // Drops the folder and the last extension: "C:\in\scan.tif" gives "scan". Illegal path
        // characters throw and give false with an empty name; a null path returns true with name
        // null.
        name = System.IO.Path.GetFileNameWithoutExtension(strpath);
        return true;
      }
      catch
      {
        return false;
      }
    } // TryGetFilenameFromPath

    // ---------------------------------------------------------------------------
    public static void CopyTo(Stream input, Stream output)
    {
      byte[] buffer = new byte[2048]; // Fairly arbitrary size
      int bytesRead = 0;

      // Copies from the current position to the end of input. Neither stream is rewound, flushed
      // or closed here.
      while ((bytesRead = input.Read(buffer, 0, 2048)) > 0)
      {
        output.Write(buffer, 0, bytesRead);
      } // while
    } // Copy

    // ---------------------------------------------------------------------------
    public static bool SQLNameSequenceIsValid(string name)
    {
      // Accepts any text of three or more characters wrapped in [ ] without looking inside.
      // Otherwise every character must be an ASCII letter, digit, '_', '@' or '#', and the first
      // may be neither '@' nor a digit. Length and reserved words are not checked here.
      if (string.IsNullOrEmpty(name))
        return false;

      //  ^                 # anchor the start
      //  [a-zA-Z_@#]       # 1. a letter, underscore, at or hash 
      //  [a-zA-Z0-9_@$#]*	 # 2. zero or more characters of a specific subset
      //  $                 # assert position at end of a line  

      // SQL Server has a complex set naming rules for tables, most notably
      // 1. Contain any combination of alphabetic characters (Latin characters a-z, and A-Z, noting that alphabetical characters in extended character sets are allowed), numerals or the underscore character (_).
      // 2. Be between 1 and 128 characters long, not counting the "#" character if it's used as a prefix for a temporary table name.
      // 3. Not contain spaces.
      // 4. First character must be alphabetical (noting again that extended alphabetic characters are allowed). There is a single exception to this rule for local temporary table names where the first character of the table name may be a single "#". Global temporary table names start with "##" e.g. ##TempTable. The single "#" counts as part of the table name. Therefore a local temporary table name is limited to 127 characters instead of 128. 
      // 5. Must be unique within a UDB. See SQL0601.
      // 6. Must not be a SQL reserved word.
      int slen = name.Length;
      // Single brace names are used for SQL query Entities with underscore and db name e.g. [Sales_20091016]
      if (slen >= 3)
        if (name[0] == '[' && name[slen - 1] == ']')
          return true;

      // Step 2 — Check individual characters for conformity
      for (int i = 0; i < name.Length; i = i + 1)
      {
        if (name[i] == '@' && i == 0)
          return false;

        if (name[i] >= '0' && name[i] <= '9' && i == 0)
          return false;

        // '#' is allowed in any position, including first: "#Temp" and "Sales_2009" pass, while
        // "9Sales", "@x" and "My Table" fail.
        if ((name[i] < '0' || name[i] > '9')
          && (name[i] < 'A' || name[i] > 'Z')
          && (name[i] < 'a' || name[i] > 'z')
          && (name[i] != '@' && name[i] != '#')
          && name[i] != '_')
          return false;
      } // for 
      return true;
    } // SQLNameSequenceIsValid

    // ---------------------------------------------------------------------------
    public static bool SQLTablePrefixSequenceIsValid(string name)
    {
      // Same character rules as SQLNameSequenceIsValid but with no bracket exception, so "[Sales]"
      // fails here.
      if (string.IsNullOrEmpty(name))
        return false;
      // Check individual characters for conformity
      int _prefixlen = name.Length;
      for (int i = 0; i < name.Length; i = i + 1)
      {
        if (name[i] == '@' && i == 0)
          return false;

        if (name[i] >= '0' && name[i] <= '9' && i == 0)
          return false;

        if ((name[i] < '0' || name[i] > '9')
          && (name[i] < 'A' || name[i] > 'Z')
          && (name[i] < 'a' || name[i] > 'z')
          && (name[i] != '@' && name[i] != '#')
          && name[i] != '_')
          return false;
      } // for 
      return true;
    } // SQLTablePrefixSequenceIsValid

    // ---------------------------------------------------------------------------
    public static bool IsDBaseKeyword(string name)
    {
      // Exact, case-insensitive match of the whole name, which must not be null. Names in brackets
      // or with surrounding spaces are not matched.
      if (name.ToUpper() == "ADD")
	    return true;

      else if (name.ToUpper() == "EXTERNAL")
        return true;

      else if (name.ToUpper() == "PROCEDURE")
        return true;

      else if (name.ToUpper() == "ALL")
        return true;

      else if (name.ToUpper() == "FETCH")
        return true;

      else if (name.ToUpper() == "PUBLIC")
        return true;

      else if (name.ToUpper() == "ALTER")
        return true;

      else if (name.ToUpper() == "FILE")
        return true;

      else if (name.ToUpper() == "RAISERROR")
        return true;

      else if (name.ToUpper() == "AND")
        return true;

      else if (name.ToUpper() == "FILLFACTOR")
        return true;

      else if (name.ToUpper() == "READ")
        return true;

      else if (name.ToUpper() == "ANY")
        return true;

      else if (name.ToUpper() == "FOR")
        return true;

      else if (name.ToUpper() == "READTEXT")
        return true;

      else if (name.ToUpper() == "AS")
        return true;

      else if (name.ToUpper() == "FOREIGN")
        return true;

      else if (name.ToUpper() == "RECONFIGURE")
        return true;

      else if (name.ToUpper() == "ASC")
        return true;

      else if (name.ToUpper() == "FREETEXT")
        return true;

      else if (name.ToUpper() == "REFERENCES")
        return true;

      else if (name.ToUpper() == "AUTHORIZATION")
        return true;

      else if (name.ToUpper() == "FREETEXTTABLE")
        return true;

      else if (name.ToUpper() == "REPLICATION")
        return true;

      else if (name.ToUpper() == "BACKUP")
        return true;

      else if (name.ToUpper() == "FROM")
        return true;

      else if (name.ToUpper() == "RESTORE")
        return true;

      else if (name.ToUpper() == "BEGIN")
        return true;

      else if (name.ToUpper() == "FULL")
        return true;

      else if (name.ToUpper() == "RESTRICT")
        return true;

      else if (name.ToUpper() == "BETWEEN")
        return true;

      else if (name.ToUpper() == "FUNCTION")
        return true;

      else if (name.ToUpper() == "RETURN")
        return true;

      else if (name.ToUpper() == "BREAK")
        return true;

      else if (name.ToUpper() == "GOTO")
        return true;

      else if (name.ToUpper() == "REVERT")
        return true;

      else if (name.ToUpper() == "BROWSE")
        return true;

      else if (name.ToUpper() == "GRANT")
        return true;

      else if (name.ToUpper() == "REVOKE")
        return true;

      else if (name.ToUpper() == "BULK")
        return true;

      else if (name.ToUpper() == "GROUP")
        return true;

      else if (name.ToUpper() == "RIGHT")
        return true;

      else if (name.ToUpper() == "BY")
        return true;

      else if (name.ToUpper() == "HAVING")
        return true;

      else if (name.ToUpper() == "ROLLBACK")
        return true;

      else if (name.ToUpper() == "CASCADE")
        return true;

      else if (name.ToUpper() == "HOLDLOCK")
        return true;

      else if (name.ToUpper() == "ROWCOUNT")
        return true;

      else if (name.ToUpper() == "CASE")
        return true;

      else if (name.ToUpper() == "IDENTITY")
        return true;

      else if (name.ToUpper() == "ROWGUIDCOL")
        return true;

      else if (name.ToUpper() == "CHECK")
        return true;

      else if (name.ToUpper() == "IDENTITY_INSERT")
        return true;

      else if (name.ToUpper() == "RULE")
        return true;

      else if (name.ToUpper() == "CHECKPOINT")
        return true;

      else if (name.ToUpper() == "IDENTITYCOL")
        return true;

      else if (name.ToUpper() == "SAVE")
        return true;

      else if (name.ToUpper() == "CLOSE")
        return true;

      else if (name.ToUpper() == "IF")
        return true;

      else if (name.ToUpper() == "SCHEMA")
        return true;

      else if (name.ToUpper() == "CLUSTERED")
        return true;

      else if (name.ToUpper() == "IN")
        return true;

      else if (name.ToUpper() == "SECURITYAUDIT")
        return true;

      else if (name.ToUpper() == "COALESCE")
        return true;

      else if (name.ToUpper() == "INDEX")
        return true;

      else if (name.ToUpper() == "SELECT")
        return true;

      else if (name.ToUpper() == "COLLATE")
        return true;

      else if (name.ToUpper() == "INNER")
        return true;

      else if (name.ToUpper() == "SEMANTICKEYPHRASETABLE")
        return true;

      else if (name.ToUpper() == "COLUMN")
        return true;

      else if (name.ToUpper() == "INSERT")
        return true;

      else if (name.ToUpper() == "SEMANTICSIMILARITYDETAILSTABLE")
        return true;

      else if (name.ToUpper() == "COMMIT")
        return true;

      else if (name.ToUpper() == "INTERSECT")
        return true;

      else if (name.ToUpper() == "SEMANTICSIMILARITYTABLE")
        return true;

      else if (name.ToUpper() == "COMPUTE")
        return true;

      else if (name.ToUpper() == "INTO")
        return true;

      else if (name.ToUpper() == "SESSION_USER")
        return true;

      else if (name.ToUpper() == "CONSTRAINT")
        return true;

      else if (name.ToUpper() == "IS")
        return true;

      else if (name.ToUpper() == "SET")
        return true;

      else if (name.ToUpper() == "CONTAINS")
        return true;

      else if (name.ToUpper() == "JOIN")
        return true;

      else if (name.ToUpper() == "SETUSER")
        return true;

      else if (name.ToUpper() == "CONTAINSTABLE")
        return true;

      else if (name.ToUpper() == "KEY")
        return true;

      else if (name.ToUpper() == "SHUTDOWN")
        return true;

      else if (name.ToUpper() == "CONTINUE")
        return true;

      else if (name.ToUpper() == "KILL")
        return true;

      else if (name.ToUpper() == "SOME")
        return true;

      else if (name.ToUpper() == "CONVERT")
        return true;

      else if (name.ToUpper() == "LEFT")
        return true;

      else if (name.ToUpper() == "STATISTICS")
        return true;

      else if (name.ToUpper() == "CREATE")
        return true;

      else if (name.ToUpper() == "LIKE")
        return true;

      else if (name.ToUpper() == "SYSTEM_USER")
        return true;

      else if (name.ToUpper() == "CROSS")
        return true;

      else if (name.ToUpper() == "LINENO")
        return true;

      else if (name.ToUpper() == "TABLE")
        return true;

      else if (name.ToUpper() == "CURRENT")
        return true;

      else if (name.ToUpper() == "LOAD")
        return true;

      else if (name.ToUpper() == "TABLESAMPLE")
        return true;

      else if (name.ToUpper() == "CURRENT_DATE")
        return true;

      else if (name.ToUpper() == "MERGE")
        return true;

      else if (name.ToUpper() == "TEXTSIZE")
        return true;

      else if (name.ToUpper() == "CURRENT_TIME")
        return true;

      else if (name.ToUpper() == "NATIONAL")
        return true;

      else if (name.ToUpper() == "THEN")
        return true;

      else if (name.ToUpper() == "CURRENT_TIMESTAMP")
        return true;

      else if (name.ToUpper() == "NOCHECK")
        return true;

      else if (name.ToUpper() == "TO")
        return true;

      else if (name.ToUpper() == "CURRENT_USER")
        return true;

      else if (name.ToUpper() == "NONCLUSTERED")
        return true;

      else if (name.ToUpper() == "TOP")
        return true;

      else if (name.ToUpper() == "CURSOR")
        return true;

      else if (name.ToUpper() == "NOT")
        return true;

      else if (name.ToUpper() == "TRAN")
        return true;

      else if (name.ToUpper() == "DATABASE")
        return true;

      else if (name.ToUpper() == "NULL")
        return true;

      else if (name.ToUpper() == "TRANSACTION")
        return true;

      else if (name.ToUpper() == "DBCC")
        return true;

      else if (name.ToUpper() == "NULLIF")
        return true;

      else if (name.ToUpper() == "TRIGGER")
        return true;

      else if (name.ToUpper() == "DEALLOCATE")
        return true;

      else if (name.ToUpper() == "OF")
        return true;

      else if (name.ToUpper() == "TRUNCATE")
        return true;

      else if (name.ToUpper() == "DECLARE")
        return true;

      else if (name.ToUpper() == "OFF")
        return true;

      else if (name.ToUpper() == "TRY_CONVERT")
        return true;

      else if (name.ToUpper() == "DEFAULT")
        return true;

      else if (name.ToUpper() == "OFFSETS")
        return true;

      else if (name.ToUpper() == "TSEQUAL")
        return true;

      else if (name.ToUpper() == "DELETE")
        return true;

      else if (name.ToUpper() == "ON")
        return true;

      else if (name.ToUpper() == "UNION")
        return true;

      else if (name.ToUpper() == "DENY")
        return true;

      else if (name.ToUpper() == "OPEN")
        return true;

      else if (name.ToUpper() == "UNIQUE")
        return true;

      else if (name.ToUpper() == "DESC")
        return true;

      else if (name.ToUpper() == "OPENDATASOURCE")
        return true;

      else if (name.ToUpper() == "UNPIVOT")
        return true;

      else if (name.ToUpper() == "DISK")
        return true;

      else if (name.ToUpper() == "OPENQUERY")
        return true;

      else if (name.ToUpper() == "UPDATE")
        return true;

      else if (name.ToUpper() == "DISTINCT")
        return true;

      else if (name.ToUpper() == "OPENROWSET")
        return true;

      else if (name.ToUpper() == "UPDATETEXT")
        return true;

      else if (name.ToUpper() == "DISTRIBUTED")
        return true;

      else if (name.ToUpper() == "OPENXML")
        return true;

      else if (name.ToUpper() == "USE")
        return true;

      else if (name.ToUpper() == "DOUBLE")
        return true;

      else if (name.ToUpper() == "OPTION")
        return true;

      else if (name.ToUpper() == "USER")
        return true;

      else if (name.ToUpper() == "DROP")
        return true;

      else if (name.ToUpper() == "OR")
        return true;

      else if (name.ToUpper() == "VALUES")
        return true;

      else if (name.ToUpper() == "DUMP")
        return true;

      else if (name.ToUpper() == "ORDER")
        return true;

      else if (name.ToUpper() == "VARYING")
        return true;

      else if (name.ToUpper() == "ELSE")
        return true;

      else if (name.ToUpper() == "OUTER")
        return true;

      else if (name.ToUpper() == "VIEW")
        return true;

      else if (name.ToUpper() == "END")
        return true;

      else if (name.ToUpper() == "OVER")
        return true;

      else if (name.ToUpper() == "WAITFOR")
        return true;

      else if (name.ToUpper() == "ERRLVL")
        return true;

      else if (name.ToUpper() == "PERCENT")
        return true;

      else if (name.ToUpper() == "WHEN")
        return true;

      else if (name.ToUpper() == "ESCAPE")
        return true;

      else if (name.ToUpper() == "PIVOT")
        return true;

      else if (name.ToUpper() == "WHERE")
        return true;

      else if (name.ToUpper() == "EXCEPT")
        return true;

      else if (name.ToUpper() == "PLAN")
        return true;

      else if (name.ToUpper() == "WHILE")
        return true;

      else if (name.ToUpper() == "EXEC")
        return true;

      else if (name.ToUpper() == "PRECISION")
        return true;

      else if (name.ToUpper() == "WITH")
        return true;

      else if (name.ToUpper() == "EXECUTE")
        return true;

      else if (name.ToUpper() == "PRIMARY")
        return true;

      else if (name.ToUpper() == "WITHIN GROUP")
        return true;

      else if (name.ToUpper() == "EXISTS")
        return true;

      else if (name.ToUpper() == "PRINT")
        return true;

      else if (name.ToUpper() == "WRITETEXT")
        return true;

      else if (name.ToUpper() == "EXIT")
        return true;

      else if (name.ToUpper() == "PROC")
        return true;

      else
        return false;
    } // IsDBaseKeyword

    // ---------------------------------------------------------------------------
    public static string LockedOutMessage(int ndocid, string[] lockedoutdata, string defaultmsg)
    {
      // lockedoutdata needs at least two elements, and three when the first two are both "1".
      string[] _strlockedoutdata = lockedoutdata;
      string _strmsg = "";

      // Only element 0 equal to "1" selects a specific message. Element 1 "1" means the document
      // is locked, and the owner from element 2 is reported when present; "2" means the background
      // processor holds it. Anything else yields defaultmsg.
      if (_strlockedoutdata[0].ToString().ToUpper() == "1") // acknowledged exception flag
      {
        if (_strlockedoutdata[1] == "1")
        {
          if (!string.IsNullOrEmpty(_strlockedoutdata[2]))
        _strmsg = string.Format("Access denied on document {0}, reported owner {1}", ndocid, _strlockedoutdata[2]);
          else 
        _strmsg = string.Format("Access denied, document {0} was locked at the time of access", ndocid);
        }
        else if (_strlockedoutdata[1] == "2")
          _strmsg = string.Format("Access denied, document {0} reported to be owned by background processor.", ndocid);
        else
          _strmsg = defaultmsg;
      }
      else
      {
        // do not handle this, generally the data from the server is invalid in this case
        _strmsg = defaultmsg;
      } 
      return _strmsg;
    } // LockedOutMessage

    // ---------------------------------------------------------------------------
    // ResourceTagForServerMessage
    //
    // Sample input:  #IV1AccDate1Name#0:Invalid format for DateInvoice:22nd Jan 2009
    public static string ResourceTagForServerMessage(string strinput)
    {
      string strtag = "";
      if (string.IsNullOrEmpty(strinput))
        return "";

      // Only the leading code is compared and the text after it is ignored. Codes are checked in
      // order, so a longer code starting with "#IV1" also maps to the string-format tag.
      if (strinput.StartsWith("#IV1"))
      	strtag = "DataType_Error_StringFormat";
      else if (strinput.StartsWith("#IV2"))
      	strtag = "DataType_Error_DatemmddyyyyFormat";
      else if (strinput.StartsWith("#IV3"))
      	strtag = "DataType_Error_DateyyyymmddFormat";
      else if (strinput.StartsWith("#IV4"))
      	strtag = "DataType_Error_DateddmmyyyyFormat";
      else if (strinput.StartsWith("#IV5"))
      	strtag = "DataType_Error_AmountFormat";
      else if (strinput.StartsWith("#IV6"))
      	strtag = "DataType_Error_PostCodeFormat";
      else if (strinput.StartsWith("#IV7"))
      	strtag = "DocData_Error_IncorrectFormat";
      else if (strinput.StartsWith("#IV8"))
      	strtag = "LineData_Error_IncorrectItemFormat";
      else if (strinput.StartsWith("#IV9"))
      	strtag = "DataType_Error_NumericFormat";
      else if (strinput.StartsWith("#TD1"))
      	strtag = "TplDetect_Fail";
      else if (strinput.StartsWith("#TD2"))
      	strtag = "TplDetect_Success_NoTpl";
      // Unknown codes and empty input give an empty tag.
      return strtag;
    } // ResourceTagForServerMessage
  }  // Globals
} //DbCapCommon
