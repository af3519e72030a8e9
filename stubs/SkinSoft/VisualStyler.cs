// Stand-in for SkinSoft VisualStyler: the skinning component the start-ups configure. It is a renderer
// here: it keeps its settings and accepts a style file, but only under a licence, and no licence can
// be made (VisualStylerLicense has no public constructor), so every start-up skips skinning.
using System;
using System.ComponentModel;
using System.IO;

namespace SkinSoft.VisualStyler
{
    [Flags]
    public enum TargetControls { None = 0, Forms = 1, MessageBox = 2, MainForm = 4, Dialogs = 8, Bars = 16, ContainerControls = 32, Panels = 64, All = 0xFFFF }

    public enum SkinMode { NoSkin, Application, Macro, FullSkinning, ByTargetControls }

    public enum ToolStripRenderStyle { VisualStyle, ToolStripProfessional, Custom }

    public enum ShadowStyle { None, NonClientAreaShadow, AllWindows, All }

    public class VisualStyler : Component, ISupportInitialize
    {
        public VisualStyler() { }
        public void BeginInit() { }
        public void EndInit() { }
        public VisualStyler(IContainer container) { container?.Add(this); }
        public Licensing.VisualStylerLicense License { get; set; }
        public TargetControls TargetControls { get; set; }
        public SkinMode SkinMode { get; set; }
        public ToolStripRenderStyle ToolStripStyle { get; set; }
        public ShadowStyle ShadowStyle { get; set; }
        public bool HookSystemColors { get; set; }
        public bool HookSystemDrawing { get; set; }
        public bool HookVisualStyles { get; set; }
        public bool CustomBackgroundPaint { get; set; }
        public bool SkinCommonDialogs { get; set; }
        public bool SkinSystemControls { get; set; }
        public bool SkinToggleButtons { get; set; }
        public bool UseSystemFonts { get; set; }
        public string GlobalExcludeTag { get; set; }
        public string GlobalIncludeTag { get; set; }
        public string VisualStyleFile { get; private set; }

        // Takes the style file; nothing is drawn differently.
        public void LoadVisualStyle(string fileName)
        {
            if (License == null) throw new InvalidOperationException("VisualStyler: no licence");
            if (!File.Exists(fileName)) throw new FileNotFoundException("Visual style file not found", fileName);
            VisualStyleFile = fileName;
        }
    }
}

namespace SkinSoft.VisualStyler.Licensing
{
    // The licence type the start-ups read from their resources; none can be made, so none passes.
    [Serializable]
    public sealed class VisualStylerLicense
    {
        private VisualStylerLicense() { }
    }
}

namespace SkinSoft.VisualStyler.Domain
{
    // Namespace imported by the scanner's start-up; it uses none of its types.
    internal static class DomainNamespace { }
}
