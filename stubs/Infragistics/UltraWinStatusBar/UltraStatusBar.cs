// Stand-in for Infragistics.Win.UltraWinStatusBar: a status bar on a StatusStrip; each panel (by index
// or key) is a status label showing its Text; the bar's own Text shows when it has no panels.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace Infragistics.Win.UltraWinStatusBar
{
    public enum PanelSizingMode { Default, Fixed, Adjustable, Automatic, Spring }
    public enum PanelStyle { Default, Text, Progress, Date, Time, ControlContainer }

    public partial class UltraStatusPanel
    {
        internal readonly ToolStripStatusLabel Label = new ToolStripStatusLabel { TextAlign = System.Drawing.ContentAlignment.MiddleLeft, AutoSize = false, Size = new System.Drawing.Size(100, 17) };
        private PanelSizingMode sizingMode;
        public UltraStatusPanel() { Label.Tag = this; }
        public string Key { get { return Label.Name; } set { Label.Name = value; } }
        public string Text { get { return Label.Text; } set { Label.Text = value; } }
        public int Width { get { return Label.Width; } set { Label.Width = value; } }
        public bool Visible { get { return Label.Available; } set { Label.Available = value; } }
        /// <summary>
        /// BorderStyle, Style and Appearance are only stored and never change the label.
        /// Infragistics draws the border and appearance, and the Progress, Date and Time styles
        /// show a progress bar or the current date or time; this stub shows the panel's Text for
        /// every style.
        /// </summary>
        public UIElementBorderStyle BorderStyle { get; set; }
        public PanelStyle Style { get; set; }
        public AppearanceBase Appearance { get; set; } = new Appearance();
        public object Tag { get; set; }
        public string ToolTipText { get { return Label.ToolTipText; } set { Label.ToolTipText = value; } }
        public PanelSizingMode SizingMode { get { return sizingMode; } set { sizingMode = value; Label.Spring = value == PanelSizingMode.Spring; } }
    }

    public partial class StatusPanelsCollection : IEnumerable<UltraStatusPanel>
    {
        private readonly List<UltraStatusPanel> panels = new List<UltraStatusPanel>();
        private readonly UltraStatusBar owner;
        internal StatusPanelsCollection(UltraStatusBar owner) { this.owner = owner; }
        public int Count { get { return panels.Count; } }
        public UltraStatusPanel this[int index] { get { return panels[index]; } }
        public UltraStatusPanel this[string key]
        {
            get
            {
                UltraStatusPanel p = panels.Find(x => x.Key == key);
                if (p == null) throw new KeyNotFoundException("Key not found: " + key);
                return p;
            }
        }
        public bool Exists(string key) { return panels.Exists(x => x.Key == key); }
        public UltraStatusPanel Add(string key) { UltraStatusPanel p = new UltraStatusPanel { Key = key }; Add(p); return p; }
        public void Add(UltraStatusPanel panel) { panels.Add(panel); owner.Items.Add(panel.Label); owner.ShowText(); }
        public void AddRange(UltraStatusPanel[] range) { foreach (UltraStatusPanel p in range) Add(p); }
        public void Clear() { foreach (UltraStatusPanel p in panels) owner.Items.Remove(p.Label); panels.Clear(); owner.ShowText(); }
        public IEnumerator<UltraStatusPanel> GetEnumerator() { return panels.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return panels.GetEnumerator(); }
    }

    public partial class UltraStatusBar : StatusStrip, ISupportInitialize
    {
        private readonly ToolStripStatusLabel textLabel = new ToolStripStatusLabel { Spring = true, TextAlign = System.Drawing.ContentAlignment.MiddleLeft };

        public UltraStatusBar()
        {
            Panels = new StatusPanelsCollection(this);
            Items.Add(textLabel);
            SizingGrip = false;
            AutoSize = false;
            Height = 23;
        }

        public StatusPanelsCollection Panels { get; private set; }
        /// <summary>
        /// These border and appearance settings are kept but not drawn, unlike the Infragistics
        /// status bar, which applies them to the bar and its panels.
        /// </summary>
        public UIElementBorderStyle BorderStyle { get; set; }
        public UIElementBorderStyle BorderStylePanel { get; set; }
        public AppearanceBase Appearance { get; set; } = new Appearance();
        public bool UseAppStyling { get; set; } = true;

        public override string Text
        {
            get { return textLabel.Text; }
            set { textLabel.Text = value; }
        }

        internal void ShowText()
        {
            if (Panels.Count == 0) { if (!Items.Contains(textLabel)) Items.Insert(0, textLabel); }
            else Items.Remove(textLabel);
        }

        void ISupportInitialize.BeginInit() { }
        void ISupportInitialize.EndInit() { }
    }
}
