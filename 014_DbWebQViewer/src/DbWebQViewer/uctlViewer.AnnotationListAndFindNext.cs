using System;
using System.Windows.Forms;

namespace DbWebQViewer
{
    public partial class uctlViewer : UserControl
    {
        /// <summary>
        /// Shows the annotation list once the control has laid out, at the splitter position the
        /// user left it at.
        /// </summary>
        private void timer2_Tick(object sender, EventArgs e)
        {
            timer2.Enabled = false;
            splitContainer1.Panel2Collapsed = false;
            lvAnnotations.Visible = true;
            int distance = RegEdit.GetSetting("HKEY_CURRENT_USER\\Software\\Version One\\DbWebQ\\MainForm", "Splitter1", splitContainer1.SplitterDistance);
            if (distance >= splitContainer1.Panel1MinSize && distance < splitContainer1.Height - splitContainer1.Panel2MinSize)
                splitContainer1.SplitterDistance = distance;
            SizeDbViewers();
        }

        /// <summary>
        /// Selects the next occurrence of the text after the last one found, going round to the
        /// start of the document once.
        /// </summary>
        private void find__findNext(string findvalue)
        {
            m_findtext = findvalue;
            int found = rtxtBlobDisplay.Find(findvalue, Math.Min(m_findtextindex, rtxtBlobDisplay.TextLength), RichTextBoxFinds.None);
            if (found < 0 && m_findtextindex > 0)
                found = rtxtBlobDisplay.Find(findvalue, 0, RichTextBoxFinds.None);
            if (found < 0)
            {
                MessageBox.Show("Cannot find \"" + findvalue + "\"", "Find Text", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            // Mono's Find gives the position without selecting the text.
            rtxtBlobDisplay.Select(found, findvalue.Length);
            m_findtextindex = found + findvalue.Length;
        }
    }
}
