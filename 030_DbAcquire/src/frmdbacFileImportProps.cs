/*
 * Edits a FileImportProps object in a modal dialog. The Shown handler copies its blank-front-page
 * and pixel-type settings into the controls, and OK writes the controls back into that same object
 * before closing. Both OK and Cancel close with DialogResult.Cancel, so callers can tell an
 * accepted edit only through OKClicked. While the controls are being filled, m_formshowing is
 * raised so the checkbox handler leaves the threshold box alone until Shown sets its enabled state
 * once.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

using DbAcqCommon;
using static DbAcqCommon.Types;

using ZALBEREN.Globalization;

namespace DbAcquire
{
    partial class frmdbacFileImportProps : Form
    {
        private bool m_okclicked = false;
        /// <summary>
        /// Kept parallel to cbColorMode.Items: entry i is the pixel type for combo row i, because
        /// LoadPixelType adds both in the same order.
        /// </summary>
        private List<twnPixelType> m_colormodes = new List<twnPixelType>();
        private bool m_formshowing = false;

        public frmdbacFileImportProps(AcqSource acqsource, FileImportProps fimpprops)
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
            
            m_acqsource = acqsource;
            m_fimpprops = fimpprops;
        }


        public FileImportProps FileImportProps
        {
            get { return m_fimpprops; }
            set { m_fimpprops = value; }
        }

        public bool OKClicked
        {
            get { return m_okclicked; }
            set { m_okclicked = value; }
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            // Runs before m_okclicked is set, so the object already holds the edited values by the
            // time OKClicked reads true.
            UpdateSettings();
            m_okclicked = true;
            this.DialogResult = DialogResult.Cancel;
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
        }

        private void UpdateSettings()
        {
            UpdateFrontDeleteBlankPage();
            UpdatePixelType();
        }

        private void UpdatePixelType()
        {
            // Maps the selected row back through m_colormodes; for example, row 1 gives TWPT_RGB.
            m_fimpprops.PixelType = m_colormodes[cbColorMode.SelectedIndex];
        }

        private void UpdateFrontDeleteBlankPage()
        {
            int threshold = 0;
            m_fimpprops.DeleteFrontPageEnabled = chkFrontDeleteEnabled.Checked;
            // Text that does not parse as an int, such as an empty box, stores 0; "512" stores
            // 512.
            if (int.TryParse(txtFrontDeleteThreshold.Text, out threshold) == false)
            {
                m_fimpprops.FrontDeleteThreshold = 0;
            }
            else
                m_fimpprops.FrontDeleteThreshold = threshold;
        }

        private void frmdbacFileImportProps_Shown(object sender, EventArgs e)
        {
            m_formshowing = true;
            LoadFrontDeleteBlankPage();
            LoadPixelType();
            // Set once here because CheckedChanged returned early while m_formshowing was true.
            txtFrontDeleteThreshold.Enabled = chkFrontDeleteEnabled.Checked;
            m_formshowing = false;
        }
        private void LoadFrontDeleteBlankPage()
        {
            chkFrontDeleteEnabled.Checked = m_fimpprops.DeleteFrontPageEnabled;
            txtFrontDeleteThreshold.Text = m_fimpprops.FrontDeleteThreshold.ToString();
        }

        private void LoadPixelType()
        {
            cbColorMode.Items.Add(MessageFactory.GetString("DbAcquire_Black_and_White", "Black and White"));
            cbColorMode.Items.Add(MessageFactory.GetString("DbAcquire_Color", "Color"));
            m_colormodes.Add(twnPixelType.TWPT_BW);
            m_colormodes.Add(twnPixelType.TWPT_RGB);
            SetPixelTypeDisplay();
        }

        private void SetPixelTypeDisplay()
        {
            for (int i = 0; i < m_colormodes.Count; i++)
            {
                if (m_fimpprops.PixelType == m_colormodes[i])
                {
                    cbColorMode.SelectedIndex = i;
                    return;
                }
            }
            // A stored pixel type that is neither TWPT_BW nor TWPT_RGB shows as row 0, so pressing
            // OK rewrites it as TWPT_BW.
            cbColorMode.SelectedIndex = 0;
        }

        private void chkFrontDeleteEnabled_CheckedChanged(object sender, EventArgs e)
        {
            if (m_formshowing) return;
            txtFrontDeleteThreshold.Enabled = chkFrontDeleteEnabled.Checked;
        }
    }
}
