/*
 * Holds one fax job as a flat set of get/set properties. The scheduled time is kept as five
 * separate ints, which DisplayFaxTime joins into a DateTime on each read. Clone copies every
 * property into a new Fax, but the attachments list is shared by reference, not duplicated. No
 * property is validated, so any combination of values can be stored.
 */
namespace SolviFen.BusinessEntities
{
    using System;
    using System.Collections.Generic;


    /// <summary>
    /// One fax job. Its property names are the *_KEY column values in SolviFenConstants.
    /// </summary>
    public class Fax
    {
        /// <summary>
        /// Created empty by the constructor so Attachments is non-null on a new Fax, though the
        /// setter may later replace it with any list, null included.
        /// </summary>
        List<String> _attachments;

        public Fax()
        {
            _attachments = new List<string>();
        }
        

        public int FaxId { get; set; }           //Data store this as varchar, convert to long, hence int here should be Okay.
        public string Message { get; set; }
        public string UserName { get; set; }        
        public string ContactNo { get; set; }
        public string NickName { get; set; }
        public string ToName { get; set; }
        public string FromName { get; set; }
        public string Company { get; set; }
        public string Phone { get; set; }
        public bool Cover { get; set; }
        public string CoverFile { get; set; }
        public bool SendNow { get; set; }
        /// <summary>
        /// Day through Minute all default to 0, so on a new Fax DisplayFaxTime yields
        /// DateTime.MinValue until valid parts are set.
        /// </summary>
        public int Day { get; set; }
        public int Month { get; set; }
        public int Year { get; set; }
        public int Hour { get; set; }
        public int Minute { get; set; }
        public string Mail { get; set; }

        public string Priority { get; set; }

        public string Popup { get; set; }
        public string Quality { get; set; }

        public string Resolution { get; set; }  //NORMAL, FINE OR 800X800        
        public string FaxSubject { get; set; }
        public string FaxStatus { get; set; }          //QUEUED, SENT, FAILED, PROCESSING



        public string FaxGroup { get; set; }
        public string Fail { get; set; }
        public int Pages { get; set; }
        public bool Filtered { get; set; }
        public string FaxTime { get; set; }
        public string Unprotected { get; set; }      //Y or N




        
        public string ControlId { get; set; }
        public bool Merge { get; set; }
        public string MergeFile { get; set; }
        public string HardCopy { get; set; }
        public string Printer { get; set; }

        public DateTime DisplayFaxTime
        {
            get
            {
                try
                {
                    // Seconds are always 0. Out-of-range parts, for example Month 0 or Month 13,
                    // make the DateTime constructor throw.
                    return new DateTime(Year,Month,Day,Hour,Minute,0);
                }
                catch
                {
                    // Every exception is swallowed and this sentinel returned, so callers must
                    // test for DateTime.MinValue rather than catch.
                    return DateTime.MinValue;
                }
            }
        }

        public List<string> Attachments
        {
            set { _attachments = value; }
            get { return _attachments; }
        }


        /// <summary>
        /// Copies all 36 settable properties one by one; DisplayFaxTime follows from the copied
        /// parts. A property added to Fax is not copied unless a line is added here.
        /// </summary>
        public Fax Clone()
        {
            Fax clone = new Fax();
            // Assigns the same List instance, so adding or removing an attachment on the clone
            // also changes the original.
            clone.Attachments = this.Attachments;
            clone.Company = this.Company;
            clone.ContactNo = this.ContactNo;
            clone.ControlId = this.ControlId;
            clone.Cover = this.Cover;
            clone.CoverFile = this.CoverFile;
            clone.Year = this.Year;
            clone.Month = this.Month;
            clone.Day = this.Day;
            clone.Hour = this.Hour;
            clone.Minute = this.Minute;
            clone.Fail = this.Fail;
            clone.FaxGroup = this.FaxGroup;
            clone.FaxId = this.FaxId;
            clone.FaxStatus = this.FaxStatus;
            clone.FaxSubject = this.FaxSubject;
            clone.FaxTime = this.FaxTime;
            clone.Filtered = this.Filtered;
            clone.FromName = this.FromName;
            clone.HardCopy = this.HardCopy;
            clone.Mail = this.Mail;
            clone.Merge = this.Merge;
            clone.MergeFile = this.MergeFile;
            clone.Message = this.Message;
            clone.NickName = this.NickName;
            clone.Pages = this.Pages;
            clone.Phone = this.Phone;
            clone.Popup = this.Popup;
            clone.Printer = this.Printer;
            clone.Priority = this.Priority;
            clone.Quality = this.Quality;
            clone.Resolution = this.Resolution;
            clone.SendNow = this.SendNow;
            clone.ToName = this.ToName;
            clone.Unprotected = this.Unprotected;
            clone.UserName = this.UserName;
            return clone;
        }
    }
}
