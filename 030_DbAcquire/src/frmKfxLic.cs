using System;
using System.Windows.Forms;

namespace DbAcquire
{
    /// <summary>
    /// Hosts the Kofax ImageControls: a scan control and an image processing control. It is never shown;
    /// DbImageAcquire takes the two controls from it once the Kofax runtime is found.
    /// </summary>
    internal class frmKfxLic : System.Windows.Forms.Form
    {
        internal AxKScanLib.AxKScan axKScan1;
        internal AxKimgpLib.AxKImgp axKImgp1;

        public frmKfxLic()
        {
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            this.axKScan1 = new AxKScanLib.AxKScan();
            this.axKImgp1 = new AxKimgpLib.AxKImgp();
            this.SuspendLayout();
            // 
            // axKScan1
            // 
            this.axKScan1.Name = "axKScan1";
            // 
            // axKImgp1
            // 
            this.axKImgp1.Name = "axKImgp1";
            // 
            // frmKfxLic
            // 
            this.ClientSize = new System.Drawing.Size(120, 60);
            this.Controls.Add(this.axKScan1);
            this.Controls.Add(this.axKImgp1);
            this.Name = "frmKfxLic";
            this.ShowInTaskbar = false;
            this.Text = "frmKfxLic";
            this.ResumeLayout(false);
        }
    }
}
