/*
 * Dialog that edits a TWAINProps object in place for a given acquisition source. When the form is
 * shown, each Load method fills a control from the properties. For the list settings, a combo box
 * is built whose index 0 means "use the default" and whose index i+1 maps to entry i of a parallel
 * value list. On OK, UpdateSettings writes every control back into the same TWAINProps; the Cancel
 * handler writes nothing. Both buttons leave DialogResult as Cancel, so callers tell the outcome
 * from OKClicked.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using DbAcqCommon;
using static DbAcqCommon.Types;

namespace DbAcquire
{
    internal partial class frmdbacTWAINProps : Form
    {
        /// <summary>
        /// Replaced by a newly created form each time the defaults button is clicked.
        /// </summary>
        private DbTWAIN.frmTWAIN m_frmtwain;
        private AcqSource m_acqsource;
        /// <summary>
        /// Edited in place by the Update methods; it is the object handed to the constructor unless
        /// the TWAINProps setter replaces it.
        /// </summary>
        private TWAINProps m_twainprops;
        /// <summary>
        /// Set only by the OK handler, after the settings have been written; the dialog result
        /// alone does not tell OK from Cancel.
        /// </summary>
        private bool m_okclicked = false;
        /// <summary>
        /// Parallel to the page size combo, shifted by one: combo index i+1 shows the entry for
        /// m_pagesizes[i], and index 0 is the default entry. m_colormodes and m_resolutions follow
        /// the same layout for their combos.
        /// </summary>
        List<twnPageSize> m_pagesizes = new List<twnPageSize>();
        List<twnPixelType> m_colormodes = new List<twnPixelType>();
        List<int> m_resolutions = new List<int>();
        /// <summary>
        /// True only while the Shown handler loads values, so the CheckedChanged handlers ignore
        /// the changes that loading makes.
        /// </summary>
        bool m_formshowing = false;

        public TWAINProps TWAINProps
        {
            get { return m_twainprops; }
            set { m_twainprops = value; }
        }

        public bool OKClicked
        {
            get { return m_okclicked; }
            set { m_okclicked = value; }
        }

        public frmdbacTWAINProps(DbTWAIN.frmTWAIN objfrmtwain, AcqSource acqsource, TWAINProps objtwainprops)
        {
            m_frmtwain = objfrmtwain;
            m_twainprops = objtwainprops;
            m_acqsource = acqsource;

            InitializeComponent();
            
            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            UpdateSettings();
            m_okclicked = true;
            // Cancel is set even on OK; the OK choice is carried by m_okclicked instead.
            this.DialogResult = DialogResult.Cancel;
        }

        private void UpdateSettings()
        {
            UpdateBackDeleteBlankPage();
            UpdateFrontDeleteBlankPage();

            UpdateFeedSource();
            UpdatePixelType();
            UpdateResolution();
            UpdateShowUI();
            UpdatePageSize();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
        }

        private void frmdbacTWAINProps_Shown(object sender, EventArgs e)
        {
            // Suppresses the checkbox handlers while their Checked values are loaded.
            m_formshowing = true;
            LoadShowUI();

            LoadBackDeleteBlankPage();
            LoadFrontDeleteBlankPage();

            LoadFeedSource();
            LoadResolution();
            LoadPixelType();
            LoadPageSize();

            // Done here directly because the CheckedChanged handlers returned early while the
            // checkboxes were being loaded.
            txtBackDeleteThreshold.Enabled = chkBackDeleteEnabled.Checked;
            txtFrontDeleteThreshold.Enabled = chkFrontDeleteEnabled.Checked;
            m_formshowing = false;
        }

        private void LoadShowUI()
        {
            chkShowUI.Checked = m_twainprops.ShowUI;
        }

        private void UpdateShowUI()
        {
            m_twainprops.ShowUI = chkShowUI.Checked;
        }

        private void LoadBackDeleteBlankPage()
        {
            chkBackDeleteEnabled.Checked = m_twainprops.DeleteBackPageEnabled;
            txtBackDeleteThreshold.Text = m_twainprops.BackDeleteThreshold.ToString();
        }

        /// <summary>
        /// Applies the same rule as the CheckedChanged handler: the threshold box is enabled
        /// exactly when the checkbox is checked.
        /// </summary>
        private void BackDeleteBlankPageEnabled()
        {
            if (chkBackDeleteEnabled.Checked)
            {
                txtBackDeleteThreshold.Enabled = true;
            }
            else
            {
                txtBackDeleteThreshold.Enabled = false;
            }
        }

        private void UpdateBackDeleteBlankPage()
        {
            int intThreshold = 0;
            // The enabled flag is stored even when the threshold text cannot be parsed.
            m_twainprops.DeleteBackPageEnabled = chkBackDeleteEnabled.Checked;
            // An empty or non-numeric box falls back to 0. The designer mask allows at most five
            // digits, so a parsed value lies between 0 and 99999.
            if (!Int32.TryParse(txtBackDeleteThreshold.Text, out intThreshold))
            {
                m_twainprops.BackDeleteThreshold = 0;
            }
            else
                m_twainprops.BackDeleteThreshold = intThreshold;
        }

        private void LoadFrontDeleteBlankPage()
        {
            chkFrontDeleteEnabled.Checked = m_twainprops.DeleteFrontPageEnabled;
            txtFrontDeleteThreshold.Text = m_twainprops.FrontDeleteThreshold.ToString();
        }

        private void FrontDeleteBlankPageEnabled()
        {
            if (chkFrontDeleteEnabled.Checked)
            {
                txtFrontDeleteThreshold.Enabled = true;
            }
            else
            {
                txtFrontDeleteThreshold.Enabled = false;
            }
        }

        private void UpdateFrontDeleteBlankPage()
        {
            int intThreshold = 0;
            m_twainprops.DeleteFrontPageEnabled = chkFrontDeleteEnabled.Checked;
            // Same rule as the back side: a failed parse stores 0.
            if (!Int32.TryParse(txtFrontDeleteThreshold.Text, out intThreshold))
            {
                m_twainprops.FrontDeleteThreshold = 0;
            }
            else
                m_twainprops.FrontDeleteThreshold = intThreshold;
        }

        private void LoadFeedSource()
        {
            // Item positions are fixed: 0 is default, 1 is ADF and 2 is flatbed. UpdateFeedSource
            // reads them back by index.
            cbSource.Items.Add("<default>");
            cbSource.Items.Add("ADF");
            cbSource.Items.Add("Flatbed");

            // DefaultFeederEnabled takes priority. FeederEnabled chooses between the ADF and
            // flatbed entries only when DefaultFeederEnabled is false.
            if (m_twainprops.DefaultFeederEnabled) //default
            {
                cbSource.SelectedIndex = 0;
            }
            else
            {
                if (m_twainprops.FeederEnabled) // document feeder
                {
                    cbSource.SelectedIndex = 1;
                }
                else // flatbed
                {
                    cbSource.SelectedIndex = 2;
                }
            }
        }

        private void UpdateFeedSource()
        {
            if (cbSource.SelectedIndex == 0)
            {
                // Choosing the default entry leaves FeederEnabled as it was.
                m_twainprops.DefaultFeederEnabled = true;
            }
            else
            { 
                m_twainprops.DefaultFeederEnabled = false;
                if (cbSource.SelectedIndex == 1)
                {
                    m_twainprops.FeederEnabled = true;
                }
                else
                { 
                    m_twainprops.FeederEnabled = false; 
                }
            }
        }

        private void LoadResolution()
        {
            // The item order must match m_resolutions, offset by one: 200 DPI is combo index 1 and
            // m_resolutions[0].
            cbResolution.Items.Add(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Default_List_Selection", "<default>"));
            cbResolution.Items.Add("200");
            cbResolution.Items.Add("300");
            cbResolution.Items.Add("400");
            cbResolution.Items.Add("600");
            m_resolutions.Add(200);
            m_resolutions.Add(300);
            m_resolutions.Add(400);
            m_resolutions.Add(600);
            SetResolution();
        }

        private void SetResolution()
        {
            if (m_twainprops.DefaultResolution == true)
            {
                cbResolution.SelectedIndex = 0;
            }
            else
            {
                // Example: a stored Resolution of 400 matches m_resolutions[2], so index 3 is
                // selected. A value not in the list, such as 150, falls through to the default
                // entry, and pressing OK then stores DefaultResolution = true.
                for (int i = 0; i < m_resolutions.Count; i++)
                {
                    if (m_twainprops.Resolution == m_resolutions[i])
                    {
                        cbResolution.SelectedIndex = i + 1;
                        return;
                    }
                }
                cbResolution.SelectedIndex = 0;
            }
        }

        private void UpdateResolution()
        {
            if (cbResolution.SelectedIndex == 0)
            {
                m_twainprops.DefaultResolution = true;
            }
            else
            {
                m_twainprops.DefaultResolution = false;
                // Subtracting one undoes the offset for the default entry: index 3 yields
                // m_resolutions[2], which is 400. Every path in SetResolution selects an index, so
                // SelectedIndex is never -1 here.
                m_twainprops.Resolution = m_resolutions[cbResolution.SelectedIndex - 1];
            }
        }

        private void LoadPixelType()
        {
            // Labels come from the message factory with the given fallback text. Only their order
            // matters to the mapping: BW is at index 1, Gray at 2 and RGB at 3.
            cbColorMode.Items.Add(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Default_List_Selection", "<default>"));
            cbColorMode.Items.Add(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Black_and_White", "Black and White"));
            cbColorMode.Items.Add(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Grayscale", "Grayscale"));
            cbColorMode.Items.Add(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Color", "Color"));
            m_colormodes.Add(twnPixelType.BW);
            m_colormodes.Add(twnPixelType.Gray);
            m_colormodes.Add(twnPixelType.RGB);

            SetPixelTypeDisplay();
        }

        private void SetPixelTypeDisplay()
        {
            if (m_twainprops.DefaultPixelType == true)
            {
                cbColorMode.SelectedIndex = 0;
            }
            else
            {
                // Same lookup as SetResolution: a PixelType outside the three listed values falls
                // back to the default entry.
                for (int i = 0; i < m_colormodes.Count; i++)
                {
                    if (m_twainprops.PixelType == m_colormodes[i])
                    {
                        cbColorMode.SelectedIndex = i + 1;
                        return;
                    }
                }
                cbColorMode.SelectedIndex = 0;
            }
        }

        private void UpdatePixelType()
        {
            if (cbColorMode.SelectedIndex == 0)
            {
                m_twainprops.DefaultPixelType = true;
            }
            else
            {
                m_twainprops.DefaultPixelType = false;
                m_twainprops.PixelType = m_colormodes[cbColorMode.SelectedIndex - 1];
            }
        }

        private void LoadPageSize()
        {
            cbPageSize.Items.Add(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Default_List_Selection", "<default>"));
            cbPageSize.Items.Add(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Scansize_A0", "A0 - 841 x 1189"));
            cbPageSize.Items.Add(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Scansize_A1", "A1 - 594 x 841"));
            cbPageSize.Items.Add(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Scansize_A2", "A2 - 420 x 594"));
            cbPageSize.Items.Add(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Scansize_A3", "A3 - 297 x 420"));
            cbPageSize.Items.Add(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Scansize_A4", "A4 - 210 x 297"));
            cbPageSize.Items.Add(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Scansize_A5", "A5 - 148 x 210"));
            cbPageSize.Items.Add(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_Scansize_B5", "B5(ISO) - 176 x 250"));
            // The last entry maps to twnPageSize.None and is distinct from the default entry at
            // index 0. Picking it clears DefaultPageSize and stores None.
            cbPageSize.Items.Add(ZALBEREN.Globalization.MessageFactory.GetString("DbAcquire_None", "None"));

            m_pagesizes.Add(twnPageSize.A0);
            m_pagesizes.Add(twnPageSize.A1);
            m_pagesizes.Add(twnPageSize.A2);
            m_pagesizes.Add(twnPageSize.A3);
            m_pagesizes.Add(twnPageSize.A4);
            m_pagesizes.Add(twnPageSize.A5);
            m_pagesizes.Add(twnPageSize.B5ISO);
            m_pagesizes.Add(twnPageSize.None);

            SetPageSizeDisplay();
        }

        private void SetPageSizeDisplay()
        {
            if (m_twainprops.DefaultPageSize == true)
            {
                cbPageSize.SelectedIndex = 0;
            }
            else
            {
                // A stored PageSize missing from m_pagesizes falls through to the default entry,
                // as with resolution and color mode.
                for (int i = 0; i < m_pagesizes.Count; i++)
                {
                    if (m_twainprops.PageSize == m_pagesizes[i])
                    {
                        cbPageSize.SelectedIndex = i + 1;
                        return;
                    }
                }
                cbPageSize.SelectedIndex = 0;
            }
        }

        private void UpdatePageSize()
        {
            if (cbPageSize.SelectedIndex == 0)
            {
                m_twainprops.DefaultPageSize = true;
            }
            else
            {
                m_twainprops.DefaultPageSize = false;
                // Example: combo index 5 selects m_pagesizes[4], which is A4.
                m_twainprops.PageSize = m_pagesizes[cbPageSize.SelectedIndex - 1];
            }
        }

        private void chkBackDeleteEnabled_CheckedChanged(object sender, EventArgs e)
        {
            // Ignored during loading. Afterwards the threshold box follows the checkbox, so a
            // threshold can only be edited while deletion is enabled for that side.
            if (m_formshowing)
                return;

            if (chkBackDeleteEnabled.Checked)
            {
                txtBackDeleteThreshold.Enabled = true;
            }
            else
            {
                txtBackDeleteThreshold.Enabled = false;
            }
        }

        private void chkFrontDeleteEnabled_CheckedChanged(object sender, EventArgs e)
        {
            // Same guard and rule as the back-side handler, applied to the front threshold box.
            if (m_formshowing)
                return;

            if (chkFrontDeleteEnabled.Checked)
            {
                txtFrontDeleteThreshold.Enabled = true;
            }
            else
            {
                txtFrontDeleteThreshold.Enabled = false;
            }
        }

        private void btnDefaults_Click(object sender, EventArgs e)
        {
            // Builds a new form on each click and hands it this dialog's acquisition source and
            // the same TWAINProps being edited, so anything it writes into those properties lands
            // in this dialog's object. It is minimized, placed at Left 10000 and run modally with
            // AutoExecute set to DefaultScanOptions.
            m_frmtwain = new DbTWAIN.frmTWAIN();
            m_frmtwain.AcqSource = m_acqsource;
            m_frmtwain.TWAINProps = m_twainprops;
            m_frmtwain.Enabled = true;
            m_frmtwain.WindowState = FormWindowState.Minimized;
            m_frmtwain.Left = 10000;
            m_frmtwain.AutoExecute = DbTWAIN.frmTWAIN.AutoExecuteType.DefaultScanOptions;
            m_frmtwain.ShowDialog();
        }
    }
}
