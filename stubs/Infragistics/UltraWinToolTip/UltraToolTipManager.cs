// Stand-in for Infragistics.Win.UltraWinToolTip: tool tips of controls, on a Windows Forms ToolTip.
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinToolTip
{
    public partial class UltraToolTipInfo
    {
        public UltraToolTipInfo() { Enabled = DefaultableBoolean.True; }
        public UltraToolTipInfo(string toolTipText, ToolTipImage toolTipImage, string toolTipTitle, DefaultableBoolean enabled)
        {
            ToolTipText = toolTipText; ToolTipImage = toolTipImage; ToolTipTitle = toolTipTitle; Enabled = enabled;
        }
        public string ToolTipText { get; set; }
        public string ToolTipTitle { get; set; }
        public ToolTipImage ToolTipImage { get; set; }
        public DefaultableBoolean Enabled { get; set; }
        public AppearanceBase Appearance { get; set; } = new Appearance();
    }

    [ProvideProperty("UltraToolTip", typeof(Control))]
    public partial class UltraToolTipManager : Component, IExtenderProvider
    {
        private readonly ToolTip tip = new ToolTip();
        private readonly Dictionary<Control, UltraToolTipInfo> infos = new Dictionary<Control, UltraToolTipInfo>();
        private Control shownOn;

        public UltraToolTipManager() { }
        public UltraToolTipManager(IContainer container) : this() { container?.Add(this); }

        public Control ContainingControl { get; set; }
        /// <summary>
        /// In this stub DisplayStyle is only stored and changes nothing, unlike the library, where
        /// it picks the style the tip is drawn in.
        /// </summary>
        public ToolTipDisplayStyle DisplayStyle { get; set; }
        public int InitialDelay { get { return tip.InitialDelay; } set { tip.InitialDelay = value; } }
        public int AutoPopDelay { get { return tip.AutoPopDelay; } set { tip.AutoPopDelay = value; } }

        bool IExtenderProvider.CanExtend(object extendee) { return extendee is Control; }

        public UltraToolTipInfo GetUltraToolTip(Control control)
        {
            UltraToolTipInfo info;
            if (!infos.TryGetValue(control, out info)) { info = new UltraToolTipInfo(); infos[control] = info; }
            return info;
        }

        public void SetUltraToolTip(Control control, UltraToolTipInfo info)
        {
            if (info == null) { infos.Remove(control); tip.SetToolTip(control, null); return; }
            infos[control] = info;
            tip.ToolTipTitle = info.ToolTipTitle ?? "";
            tip.SetToolTip(control, info.Enabled == DefaultableBoolean.False ? null : info.ToolTipText);
        }

        public void ShowToolTip(Control control)
        {
            UltraToolTipInfo info;
            if (!infos.TryGetValue(control, out info) || info.Enabled == DefaultableBoolean.False || string.IsNullOrEmpty(info.ToolTipText)) return;
            tip.ToolTipTitle = info.ToolTipTitle ?? "";
            System.Drawing.Point p = control.PointToClient(Cursor.Position);
            tip.Show(info.ToolTipText, control, p.X + 16, p.Y + 16, 5000);
            shownOn = control;
        }

        public void HideToolTip() { if (shownOn != null) { tip.Hide(shownOn); shownOn = null; } }

        protected override void Dispose(bool disposing) { if (disposing) tip.Dispose(); base.Dispose(disposing); }
    }
}
