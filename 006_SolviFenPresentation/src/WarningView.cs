/*
 * Shows a warning dialog with an icon, a message, an optional "do not show again" checkbox and
 * Resume/Abort buttons. The caller sets WarnMessage and IsVisibleWarnAgain before showing it, and
 * Load copies them onto the label and the checkbox. Resume, which is also the Enter key through
 * AcceptButton, sets ResumeProcess to true and sets WarnAgain from the checkbox. Abort, which is
 * also Escape through CancelButton, closes the form and leaves both flags as they were.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SolviFen.Presentation
{
    public class WarningView : BaseForm
    {
        #region Local Variables

        /// <summary>
        /// Only the setter and btnResume_Click write this; Abort keeps whatever the caller set.
        /// </summary>
        private Boolean _mvarWarnAgain;
        /// <summary>
        /// Load resets this to false every time, so any value set before showing the form is
        /// discarded.
        /// </summary>
        private Boolean _mvarResumeProcess;

        #endregion Local Variables

        #region Class Properties

        public Boolean WarnAgain
        {
            get
            {
                return _mvarWarnAgain;
            }
            set
            {
                _mvarWarnAgain = value;
            }
        }

        public Boolean ResumeProcess
        {
            get
            {
                return _mvarResumeProcess;
            }
            set 
            {
                _mvarResumeProcess = value;
            }
        }

        /// <summary>
        /// WarningView_Load reads this once; changes made after Load are not shown.
        /// </summary>
        public String WarnMessage { get; set; }
        public Boolean IsVisibleWarnAgain { get; set; }
        #endregion Class Properties

        #region Class Constructors

        public WarningView()
        {
            InitializeComponent();
            ZALBEREN.Globalization.UIFactory.Instance.AddForm(this);
        }

        #endregion Class Constructors

        #region Class Methods

        private void WarningView_Load(object sender, EventArgs e)
        {
            _mvarResumeProcess = false;
            lbWarningMessage.Text = WarnMessage;
            chkNotShowAgain.Visible = IsVisibleWarnAgain;
        }

        private void btnResume_Click(object sender, EventArgs e)
        {
            // Inverts the checkbox: checked gives false, unchecked gives true. A hidden checkbox
            // is still read here, and left unchecked it gives true.
            _mvarWarnAgain = ((chkNotShowAgain.Checked == true) ? false : true);
            _mvarResumeProcess = true;
            this.Close();
        }

        private void btnAbort_Click(object sender, EventArgs e)
        {
            // ResumeProcess stays false from Load, so the caller can tell this apart from Resume.
            this.Close();
        }

        #endregion Class Methods

        #region Windows Form Designer generated code

        private System.ComponentModel.IContainer components = null;
        private Infragistics.Win.Misc.UltraLabel lbWarningMessage;
        private Infragistics.Win.Misc.UltraButton btnResume;
        private Infragistics.Win.Misc.UltraButton btnAbort;
        private Infragistics.Win.UltraWinEditors.UltraCheckEditor chkNotShowAgain;
        private Infragistics.Win.UltraWinEditors.UltraPictureBox iconWarning;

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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(WarningView));
            this.lbWarningMessage = new Infragistics.Win.Misc.UltraLabel();
            this.btnResume = new Infragistics.Win.Misc.UltraButton();
            this.btnAbort = new Infragistics.Win.Misc.UltraButton();
            this.chkNotShowAgain = new Infragistics.Win.UltraWinEditors.UltraCheckEditor();
            this.iconWarning = new Infragistics.Win.UltraWinEditors.UltraPictureBox();
            this.SuspendLayout();
            // 
            // lbWarningMessage
            // 
            this.lbWarningMessage.Location = new Point(104, 12);
            this.lbWarningMessage.Name = "lbWarningMessage";
            this.lbWarningMessage.Size = new Size(303, 64);
            this.lbWarningMessage.TabIndex = 0;
            this.lbWarningMessage.Text = "lbWarningMessage";
            // 
            // btnResume
            // 
            this.btnResume.Location = new Point(125, 107);
            this.btnResume.Name = "btnResume";
            this.btnResume.Size = new Size(75, 23);
            this.btnResume.TabIndex = 1;
            this.btnResume.Text = "Resume";
            this.btnResume.Click += new EventHandler(this.btnResume_Click);
            // 
            // btnAbort
            // 
            this.btnAbort.DialogResult = DialogResult.Cancel;
            this.btnAbort.Location = new Point(206, 107);
            this.btnAbort.Name = "btnAbort";
            this.btnAbort.Size = new Size(75, 23);
            this.btnAbort.TabIndex = 2;
            this.btnAbort.Text = "Abort";
            this.btnAbort.Click += new EventHandler(this.btnAbort_Click);
            // 
            // chkNotShowAgain
            // 
            this.chkNotShowAgain.Location = new Point(12, 79);
            this.chkNotShowAgain.Name = "chkNotShowAgain";
            this.chkNotShowAgain.Size = new Size(382, 20);
            this.chkNotShowAgain.TabIndex = 3;
            this.chkNotShowAgain.Text = "Do not show this message again";
            // 
            // iconWarning
            // 
            this.iconWarning.BorderShadowColor = Color.Empty;
            this.iconWarning.DefaultImage = Properties.Resources.Alert64;
            this.iconWarning.ImageTransparentColor = Color.White;
            this.iconWarning.Location = new Point(12, 12);
            this.iconWarning.Name = "iconWarning";
            this.iconWarning.Size = new Size(81, 50);
            this.iconWarning.TabIndex = 4;
            // 
            // WarningView
            // 
            this.AcceptButton = this.btnResume;
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.CancelButton = this.btnAbort;
            this.ClientSize = new Size(411, 143);
            this.Controls.Add(this.iconWarning);
            this.Controls.Add(this.chkNotShowAgain);
            this.Controls.Add(this.btnAbort);
            this.Controls.Add(this.btnResume);
            this.Controls.Add(this.lbWarningMessage);
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.Icon = ((Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "WarningView";
            this.StartPosition = FormStartPosition.CenterParent;
            this.Text = "Warning";
            this.Load += new EventHandler(this.WarningView_Load);
            this.ResumeLayout(false);
        }

        #endregion

    }
}
