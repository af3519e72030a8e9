/*
 * Lets the user choose the color mode, whether blank front pages are deleted along with a byte
 * threshold, and the rotation for an import, all kept in plain fields. The caller sets ColorMode,
 * DeletePage, DeletePageSize and Rotation before showing the form. The Shown handler loads those
 * values into the controls, and OK copies the controls back into the same fields for the caller to
 * read afterwards. Both buttons close with DialogResult.Cancel, so OKClicked is the only sign that
 * the values were accepted. While Shown fills the controls, m_formshowing stops the checkbox
 * handler from toggling the threshold box.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Text;
using System.Windows.Forms;

using KScanLib;

using ZALBEREN.Globalization;

namespace DbAcquire
{
    public partial class frmdbacKfxFileImportProps : Form
    {
        private bool m_okclicked = false;

        private enumContants m_colormode = enumContants.KISI_COLOR_BW;
        private enumKGRotate m_rotation = enumKGRotate.KISIROTATE_OFF;

        private int m_deletepagesize = 0;
        private bool m_deletepage = false;

        /// <summary>
        /// Index-aligned with cbColorMode.Items; LoadPixelType adds to both in the same order, so
        /// row i corresponds to entry i.
        /// </summary>
        private List<enumContants> m_colormodes = new List<enumContants>();

        private bool m_formshowing = false;

        public frmdbacKfxFileImportProps()
        {
            InitializeComponent();
            UIFactory.Instance.AddForm(this);
        }

        public enumKGRotate Rotation
        {
            get { return m_rotation; }
            set { m_rotation = value; }
        }

        public enumContants ColorMode
        {
            get { return m_colormode; }
            set { m_colormode = value; }
        }

        /// <summary>
        /// Read-only to callers; only btnOK_Click sets it to true.
        /// </summary>
        public bool OKClicked
        {
            get { return m_okclicked; }
        }

        public int DeletePageSize
        {
            get { return m_deletepagesize; }
            set { m_deletepagesize = value; }
        }

        public bool DeletePage
        {
            get { return m_deletepage; }
            set { m_deletepage = value; }
        }

        private void frmKfxFileImport_Load(object sender, EventArgs e)
        {
        }

        private void LoadFrontDeleteBlankPage()
        {
            chkFrontDeleteEnabled.Checked = m_deletepage;
            txtFrontDeleteThreshold.Text = m_deletepagesize.ToString();

        }

        /// <summary>
        /// Any rotation other than the three named here, including KISIROTATE_OFF, selects opt0.
        /// </summary>
        private void LoadRotation()
        {
            if (m_rotation == enumKGRotate.KISIROTATE_CLOCKWISE_90)
                opt90.Checked = true;
            else if (m_rotation == enumKGRotate.KISIROTATE_180)
                opt180.Checked = true;
            else if (m_rotation == enumKGRotate.KISIROTATE_COUNTERCLOCKWISE_90)
                opt270.Checked = true;
            else
                opt0.Checked = true;
        }

        /// <summary>
        /// Inverse of LoadRotation. opt270 maps to counter-clockwise 90, and when opt0 or no option
        /// is checked the rotation becomes KISIROTATE_OFF.
        /// </summary>
        private void UpdateRotation()
        {
            if (opt90.Checked)
                m_rotation = enumKGRotate.KISIROTATE_CLOCKWISE_90;
            else if (opt180.Checked)
                m_rotation = enumKGRotate.KISIROTATE_180;
            else if (opt270.Checked)
                m_rotation = enumKGRotate.KISIROTATE_COUNTERCLOCKWISE_90;
            else
                m_rotation = enumKGRotate.KISIROTATE_OFF;
        }

        private void LoadPixelType()
        {
            cbColorMode.Items.Add(MessageFactory.GetString("DbAcquire_Black_and_White", "Black and White"));
            cbColorMode.Items.Add(MessageFactory.GetString("DbAcquire_Color", "Color"));
            m_colormodes.Add(enumContants.KISI_COLOR_BW);
            m_colormodes.Add(enumContants.KISI_COLOR_RGB);
            SetPixelTypeDisplay();
        }

        private void SetPixelTypeDisplay()
        {
            for (int i = 0; i < m_colormodes.Count; i++)
            {
                if (m_colormode == m_colormodes[i])
                {
                    cbColorMode.SelectedIndex = i;
                    return;
                }
            }
            // A color mode that matches neither entry shows as Black and White, so pressing OK
            // would then save KISI_COLOR_BW.
            cbColorMode.SelectedIndex = 0;
        }
        private void frmdbacKfxFileImportProps_Shown(object sender, EventArgs e)
        {
            m_formshowing = true;
            // Loads the color mode first. The checkbox assignment in LoadFrontDeleteBlankPage
            // fires CheckedChanged, which is muted by the flag set just above.
            LoadPixelType();
            LoadFrontDeleteBlankPage();
            LoadRotation();
            // Set once here because CheckedChanged returned early while m_formshowing was true.
            txtFrontDeleteThreshold.Enabled = chkFrontDeleteEnabled.Checked;
            m_formshowing = false;
        }

        private void chkFrontDeleteEnabled_CheckedChanged(object sender, EventArgs e)
        {
            if (m_formshowing) return;
            txtFrontDeleteThreshold.Enabled = chkFrontDeleteEnabled.Checked;
        }

        private void cbColorMode_SelectedIndexChanged(object sender, EventArgs e)
        {

        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            m_okclicked = true;
            UpdateSettings();
            this.DialogResult = DialogResult.Cancel;
        }

        private void UpdateSettings()
        {
            UpdateFrontDeleteBlankPage();
            UpdatePixelType();
            UpdateRotation();
        }

        private void UpdatePixelType()
        {
            // Maps the selected row back through m_colormodes; for example, row 1 gives
            // KISI_COLOR_RGB.
            m_colormode = m_colormodes[cbColorMode.SelectedIndex];
        }

        private void UpdateFrontDeleteBlankPage()
        {
            int threshold = 0;
            m_deletepage = chkFrontDeleteEnabled.Checked;
            // Text that does not parse, such as an empty box, sets the size to 0, while
            // m_deletepage still follows the checkbox; "2048" sets it to 2048.
            if (int.TryParse(txtFrontDeleteThreshold.Text, out threshold) == false)
            {
                m_deletepagesize = 0;
            }
            else
                m_deletepagesize = threshold;
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
        }
    }
}
