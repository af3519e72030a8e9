/*
 * Shows a progress dialog in one of three modes. Scanning shows only a status line and an Abort
 * button; file import shows the bar, a percentage label and Abort; barcode retrieval shows the bar
 * and percentage without Abort. Caption, MinValue and MaxValue are copied into the form and the
 * progress bar on Load, so they must be set before the form is first shown. After that, callers
 * push positions through UpdateProgress, and the Abort button forwards to whatever subscribed to
 * InterventionAction.
 */
using System;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;

namespace DbAcquire
{
    public delegate void InterventionAction();

    internal class frmdbacProgress : System.Windows.Forms.Form
    {
        /// <summary>
        /// Raised when the Abort button is clicked.
        /// </summary>
        public event InterventionAction InterventionAction;
        public enum ProgressMode { PROG_SCANNING, PROG_FILEIMPORT, PROG_BARCODES}

        private System.ComponentModel.IContainer components = null;

        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.Label lblStatus;
        private System.Windows.Forms.ProgressBar progAcquisition;
        private System.Windows.Forms.Label lblProgDescription;

        private ProgressMode m_mode = ProgressMode.PROG_SCANNING;
        private int m_minvalue = 0;
        private int m_maxvalue = 10;
        private int m_value = 0;
        private string m_caption = "";

        public string Caption
        {
            get { return m_caption; }
            set { m_caption = value; }
        }
        public int MinValue
        {
            get { return m_minvalue; }
            set { m_minvalue = value; }
        }
        public int MaxValue
        {
            get { return m_maxvalue; }
            set { m_maxvalue = value; }
        }
        public int Value
        {
            get { return m_value; }
            set { m_value = value; }
        }
        public ProgressMode Mode
        {
            get { return m_mode; }
            set { m_mode = value; }
        }
        /// <summary>
        /// The mode is stored before InitializeComponent, but visibility can only be set after it,
        /// because the controls exist only once it has run.
        /// </summary>
        public frmdbacProgress(ProgressMode mode)
        {
            this.m_mode = mode;
            InitializeComponent();
            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);
            if (mode == ProgressMode.PROG_SCANNING)
            {
                progAcquisition.Visible = false;
                lblProgDescription.Visible = false;
            }
            if (mode == ProgressMode.PROG_FILEIMPORT)
            {
                lblStatus.Visible = false;
            }
            if (mode == ProgressMode.PROG_BARCODES)
            {
                this.Text = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Progress_Barcode_Title", "Retrieving barcode data");
                btnClose.Visible = false;
                lblStatus.Visible = false;
                lblProgDescription.Visible = true;
            }
        }

        /// <summary>
        /// Any exception from the handler is swallowed. With no subscriber, invoking the event
        /// throws NullReferenceException, so the click is silently ignored.
        /// </summary>
        private void btnClose_Click(object sender, EventArgs e)
        {
            try
            {
                this.InterventionAction();
            }
            catch
            {
            }
        }

        /// <summary>
        /// Values set after Load only change the fields; the bar keeps the Minimum and Maximum
        /// copied here.
        /// </summary>
        private void frmdbacProgress_Load(object sender, EventArgs e)
        {
            if (!String.IsNullOrEmpty(m_caption))
                this.Text = m_caption;
            this.progAcquisition.Minimum = m_minvalue;
            this.progAcquisition.Maximum = m_maxvalue;
            progAcquisition.Value = m_minvalue;
        }

        /// <summary>
        /// Sets the line that scanning mode shows; the other modes hide this label.
        /// </summary>
        public void SetStatusDescription(string value)
        {
            lblStatus.Text = value;
        }
        /// <summary>
        /// Positions outside the bar's range are ignored without touching the label or m_value. The
        /// percentage is value*100 divided by MaxValue in integer division, counted from zero
        /// rather than from MinValue: value 3 with MaxValue 10 shows 30%, and 7 of 9 shows 77%.
        /// </summary>
        public void UpdateProgress(int value)
        {
            int pos;

            pos = value;
            if (pos < this.progAcquisition.Minimum || pos > this.progAcquisition.Maximum)
                return;

            int complete = Convert.ToInt32( ((value )* 100) / this.m_maxvalue  );
            string mtxt = ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Progress_Percent_Complete", "{0}% complete");
            lblProgDescription.Text = String.Format(mtxt, complete.ToString());
            progAcquisition.Value = pos;
            progAcquisition.Invalidate();
            m_value = value;

        }
        /// <summary>
        /// Applies the same range check, but shows the caller's status text in place of the
        /// computed percentage.
        /// </summary>
        public void UpdateProgress(int value,string status)
        {
            int pos;

            pos = value;

            if (pos < this.progAcquisition.Minimum || pos > this.progAcquisition.Maximum)
                return;

            lblProgDescription.Text = status;

            progAcquisition.Value = pos;
            progAcquisition.Invalidate();
            m_value = value;

        }
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.btnClose = new System.Windows.Forms.Button();
            this.lblStatus = new System.Windows.Forms.Label();
            this.progAcquisition = new System.Windows.Forms.ProgressBar();
            this.lblProgDescription = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // btnClose
            // 
            this.btnClose.Location = new System.Drawing.Point(163, 82);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 23);
            this.btnClose.TabIndex = 0;
            this.btnClose.Text = "Abort";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // lblStatus
            // 
            this.lblStatus.AutoSize = true;
            this.lblStatus.Location = new System.Drawing.Point(145, 18);
            this.lblStatus.Name = "lblStatus";
            this.lblStatus.Size = new System.Drawing.Size(118, 13);
            this.lblStatus.TabIndex = 1;
            this.lblStatus.Text = "Scanning in progress ...";
            // 
            // progAcquisition
            // 
            this.progAcquisition.Location = new System.Drawing.Point(12, 39);
            this.progAcquisition.Name = "progAcquisition";
            this.progAcquisition.Size = new System.Drawing.Size(389, 23);
            this.progAcquisition.TabIndex = 2;
            // 
            // lblProgDescription
            // 
            this.lblProgDescription.AutoSize = true;
            this.lblProgDescription.Location = new System.Drawing.Point(12, 18);
            this.lblProgDescription.Name = "lblProgDescription";
            this.lblProgDescription.Size = new System.Drawing.Size(68, 13);
            this.lblProgDescription.TabIndex = 3;
            this.lblProgDescription.Text = "0% Complete";
            // 
            // frmdbacProgress
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit;
            this.ClientSize = new System.Drawing.Size(413, 114);
            this.ControlBox = false;
            this.Controls.Add(this.lblProgDescription);
            this.Controls.Add(this.progAcquisition);
            this.Controls.Add(this.lblStatus);
            this.Controls.Add(this.btnClose);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmdbacProgress";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "DbAcquire";
            this.Load += new System.EventHandler(this.frmdbacProgress_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }



    }
}
