/*
 * Declares enums for kinds of log and message windows, a display mode, and a delegate that reports
 * a rearranged column list.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using SolviFen.BusinessEntities;

namespace SolviFen.Presentation
{
    public enum WindowFaxLogType
    {
        BASETEXTLOG,
        FAXLOG,
        SCHEDULERLOG,
        SCHEDULERSTATUS,
        COVERLAYOUTTEXT,
        MODEMSTATUS,
        MODEMCONFIGURE,
        AUDITCOMPILESTATUS,
        AUDITSERVERPRINTSTATUS
    }

    public enum WindowFaxMessageType
    {
        BASETEXTEDITOR,
        EDITFAXMESSAGE,
        EDITCOVERLAYOUTTEXT,
        EDITCONFIGURATIONFILE
    }

    public delegate void ColumnArranged(Object sender, List<ColumnProperty> columns);

    public enum DisplayMode
    {
        DisplayConfirm,
        DisplayNoConfirm,
        /// <summary>
        /// MODALWINDOW shares DisplayConfirm's value, so the two compare equal.
        /// </summary>
        MODALWINDOW = DisplayConfirm
    }
}
