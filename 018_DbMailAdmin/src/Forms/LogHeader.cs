/*
 * Data holder for one parsed log header, filled by LogFileManager.GetLogHeader with the date, the
 * hex status and its raw nine-character text. CreatedDate is not set there and stays
 * DateTime.MinValue unless other code assigns it.
 */
using System;

namespace DbMailAdmin.Forms
{
    public class LogHeader
    {
        private DateTime _CreatedDate;
        private decimal _StatusCode;
        private DateTime _ReadDate;
        private string _RealStatusCode;

        public DateTime CreatedDate
        {
            get { return _CreatedDate; }
            set { _CreatedDate = value; }
        }

        public decimal StatusCode
        {
            get { return _StatusCode; }
            set { _StatusCode = value; }
        }

        public DateTime ReadDate
        {
            get { return _ReadDate; }
            set { _ReadDate = value; }
        }
        public string RealStatusCode 
        {
            get { return _RealStatusCode; }
            set { _RealStatusCode = value; }
        } 
    }
}
