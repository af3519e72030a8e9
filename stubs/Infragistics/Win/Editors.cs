// Stand-in for Infragistics.Win embeddable editors: the editor a grid column uses for its cells, with the value type it expects.
using System;

namespace Infragistics.Win
{
    public partial class EmbeddableEditorBase
    {
    }

    public partial class EditorWithMask : EmbeddableEditorBase
    {
        /// <summary>The type the edited text is converted to.</summary>
        public Type ExpectedType { get; set; }
    }

    public partial class CheckEditor : EmbeddableEditorBase
    {
        /// <summary>The check state of the cell being edited.</summary>
        public System.Windows.Forms.CheckState CheckState { get; set; }
    }
}
