using System;
using System.Windows.Forms;
using ZALBEREN.Globalization;

namespace DbScanner
{
    /// <summary>
    /// Modeless progress window of the long runs (processing scanned images, moving batches to
    /// export). The caller sets max, then raises value as it goes and hides the window at the end.
    /// </summary>
    public partial class frmProgress : BaseForm
    {
        public frmProgress()
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
        }

        /// <summary>The number of steps of the run.</summary>
        public int max
        {
            get { return pbProgress.Maximum; }
            set { pbProgress.Maximum = Math.Max(value, 0); }
        }

        /// <summary>The steps done; shown as "value of max".</summary>
        public int value
        {
            get { return pbProgress.Value; }
            set
            {
                pbProgress.Value = Math.Min(Math.Max(value, 0), pbProgress.Maximum);
                lblStatus.Text = string.Format("{0} / {1}", pbProgress.Value, pbProgress.Maximum);
            }
        }
    }
}
