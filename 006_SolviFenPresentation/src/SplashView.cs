/*
 * Splash form that shows the image named by the BranchLogo app setting and closes itself on a
 * timer. The timer is enabled in InitializeComponent, so its 2500 ms interval starts with the
 * form. The first tick sleeps a further 500 ms and then closes, giving about three seconds on
 * screen.
 */
namespace SolviFen.Presentation
{
    using ZALBEREN.Globalization;
    using Infragistics.Win.UltraWinEditors;
    using System;
    using System.ComponentModel;
    using System.Configuration;
    using System.Drawing;
    using System.IO;
    using System.Threading;
    using System.Windows.Forms;

    public class SplashView : BaseForm
    {
        private IContainer components = null;
        private UltraPictureBox ultraPictureBox1;
        private System.Windows.Forms.Timer timerSplash;
        private UltraPictureBox picBox;

        public SplashView()
        {
            this.InitializeComponent();
            UIFactory.Instance.AddForm(this);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null))
            {
                this.components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.ultraPictureBox1 = new Infragistics.Win.UltraWinEditors.UltraPictureBox();
            this.timerSplash = new System.Windows.Forms.Timer(this.components);
            this.picBox = new Infragistics.Win.UltraWinEditors.UltraPictureBox();
            base.SuspendLayout();
            this.ultraPictureBox1.AutoSize = true;
            this.ultraPictureBox1.BackColor = Color.Transparent;
            this.ultraPictureBox1.BorderShadowColor = Color.Empty;
            this.ultraPictureBox1.ImageTransparentColor = Color.White;
            this.ultraPictureBox1.Location = new Point(0x1de, 0x134);
            this.ultraPictureBox1.Name = "ultraPictureBox1";
            this.ultraPictureBox1.Size = new Size(100, 50);
            this.ultraPictureBox1.TabIndex = 9;
            this.timerSplash.Enabled = true;
            this.timerSplash.Interval = 0x9c4;
            this.timerSplash.Tick += new EventHandler(this.timerSplash_Tick);
            this.picBox.BorderShadowColor = Color.Empty;
            this.picBox.Location = new Point(-3, -2);
            this.picBox.Name = "picBox";
            this.picBox.Size = new Size(450, 0xcd);
            this.picBox.TabIndex = 10;
            base.AutoScaleDimensions = new SizeF(11f, 24f);
            base.AutoScaleMode = AutoScaleMode.Font;
            base.ClientSize = new Size(0x1bc, 0xc7);
            base.ControlBox = false;
            base.Controls.Add(this.picBox);
            base.Controls.Add(this.ultraPictureBox1);
            base.Font = new Font("Microsoft Sans Serif", 14f, FontStyle.Regular, GraphicsUnit.Point, 0);
            base.FormBorderStyle = FormBorderStyle.FixedDialog;
            base.Margin = new Padding(6);
            base.MaximizeBox = false;
            base.MinimizeBox = false;
            base.Name = "SplashView";
            base.ShowInTaskbar = false;
            base.StartPosition = FormStartPosition.CenterScreen;
            base.Load += new EventHandler(this.SplashView_Load);
            base.ResumeLayout(false);
            base.PerformLayout();
        }

        private void SplashView_Load(object sender, EventArgs e)
        {
            string imageFileName = ConfigurationManager.AppSettings["BranchLogo"];
            // If the setting is missing or names no existing file, picBox is left without an
            // image.
            if (File.Exists(imageFileName))
            {
                Bitmap bitmap = new Bitmap(imageFileName);
                this.picBox.Image = bitmap;
            }
        }

        private void timerSplash_Tick(object sender, EventArgs e)
        {
            // The sleep blocks the UI thread for the extra 500 ms before the form closes.
            Thread.Sleep(0x1f4);
            base.Close();
        }
    }
}
