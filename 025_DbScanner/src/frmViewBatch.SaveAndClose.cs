#region Main Help Documentation
/************************************************************************/
  #region Using directives

using System;
using System.IO;
using System.Text;
using System.Collections;
using System.Collections.Generic;
using Microsoft.Win32;
using System.Windows.Forms;
using ACX = Infragistics.Win;
using Infragistics.Win.Misc;
using Infragistics.Win.UltraWinEditors;
using Infragistics.Win.UltraWinGrid;
using Infragistics.Win.UltraWinListView;
using Infragistics.Win.UltraWinListBar;
using Infragistics.Win.UltraWinToolbars;
using Infragistics.Win.UltraWinStatusBar;
using Infragistics.Win.UltraWinDock;
using Infragistics.Win.UltraWinSchedule;
using DBQuery.Common;
using DBQuery.BusinessEntity;
using DBQuery.BusinessLogic;
using DbScanner.Helpers;
using DbScanner.BusinessEntities;
using DbImageViewer;
using MessageBoxEx = ZALBEREN.Infrastructure.Common.MessageBoxEx;

  #endregion
/************************************************************************/
#endregion
namespace DbScanner
{
  public partial class frmViewBatch : Form
  {
    #region Form Event

    #region SaveChanges
    /// <summary>
    /// Saves rotations and grid values to the batch file. Returns false when tag validation fails
    /// or the batch file cannot be written. A validated batch returns true without writing anything.
    /// </summary>
    private bool SaveChanges(bool dontValidate)
    {
      bool imgChanged = false;

      if (page != null && document.ParentBatch.State != BatchState.Validated)
      {
        // A rotation counts as changed when a viewer's angle differs from the one stored in
        // _scanImage. When the front viewer is showing the back image (its file name equals
        // _backName), it is compared against BackRotation instead of FrontRotation.
        if ((imvFront.FileName != "" && imvFront.FileName != _backName && imvFront.Rotation != GetRotationEnumValue(_scanImage.FrontRotation)) || (imvBack.FileName != "" && imvBack.Rotation != GetRotationEnumValue(_scanImage.BackRotation))
          || (imvFront.FileName != "" && imvFront.FileName == _backName && imvFront.Rotation != GetRotationEnumValue(_scanImage.BackRotation)))
        {
          // With both viewers visible, both angles are copied. With only the front viewer visible,
          // its angle goes to BackRotation or FrontRotation depending on which image it currently
          // shows.
          if (imvBack.Visible)
          {
            _scanImage.FrontRotation = (int)imvFront.Rotation;
            _scanImage.BackRotation = (int)imvBack.Rotation;
          }
          else
          {
            if (imvFront.FileName == _backName)
            {
              _scanImage.BackRotation = (int)imvFront.Rotation;
            }
            else
            {
              _scanImage.FrontRotation = (int)imvFront.Rotation;
            }
          }
          // imgChanged tells the later step to replace the page's ScanImage in the reloaded batch.
          // isDirty clears the verified marker below.
          imgChanged = true;
          isDirty = true;
        }
      }

      // A validated batch returns here before the grid is committed or anything is written, so no
      // edits are saved for it.
      if( document.ParentBatch.State == BatchState.Validated )
      {
        return true;
      }

      if (isDirty)
      {
        // lDocVerified is reset here and later copied into the reloaded batch's document, so a
        // dirty save clears that marker on disk.
        document.lDocVerified = 0;
      }
      // Make sure we get the changes
      this.gvwTableDetail.PerformAction(UltraGridAction.CommitRow);

      // Validation runs only under the tag-validation toolbar and when dontValidate is false.
      // Setting DialogResult to None keeps the form open so the user can correct the cells.
      if (ToolbarName == "tbiTagValidation" && !dontValidate)
      {
        string msg = ValidateAllCell();
        if (msg != "")
        {
          MessageBoxEx.MessageBoxEx.ShowErrorMessage(msg, Application.ProductName);
          DialogResult = DialogResult.None;
          return false;
        }
      }

      string defaultValue = "";
      string tableName = "";

      // Edits are applied to the batch returned by GetOriginalBatch, not to the form's in-memory
      // batch. That copy is the one that gets written.
      Batch batch = GetOriginalBatch(document.ParentBatch);

      // The document is matched by name, so the copy's document must share the form document's
      // name.
      Document doc = batch.Documents.Find(item => item.Name == this.document.Name);
      if (doc.DestinationType == DestinationType.DbArchive)
      {
        // For DbArchive destinations, m_docType supplies the field types used by the single-band
        // branch below.
        m_docType = DbScannerHelper.BuildDocumentTypeField(doc.DestinationName);
      }

      foreach (UltraGridRow row in this.gvwTableDetail.Rows)
      {
        try
        {
          // With more than one band, each parent row is a table and its field rows sit in band 1.
          // The band 1 enumerator walks the child rows of every parent, so the TableName check
          // keeps only the current parent's fields. For parents A and B, the pass for A updates
          // only children whose parent is A.
          if (this.gvwTableDetail.DisplayLayout.Bands.Count > 1)
          {
            tableName = row.Cells["TableName"].Value.ToString();
            GridRowType rowType = GridRowType.DataRow;
            UltraGridBand band = this.gvwTableDetail.DisplayLayout.Bands[1];
            IEnumerable detailRows = band.GetRowEnumerator(rowType);
            foreach (UltraGridRow childRow in detailRows)
            {
              try
              {
                // A failure on one child row is caught, so the remaining rows are still processed.
                defaultValue = childRow.Cells["DefaultValue"].Value.ToString();
                if (tableName == childRow.ParentRow.Cells["TableName"].Value.ToString())
                {
                  UpdateDefaultValue(ref batch, ref doc, tableName, childRow.Cells["Name"].Value.ToString(), defaultValue);
                }
              }
              catch
              {
              }
            }
          }
          else
          {
            // In the single-band layout tableName is never assigned, so UpdateDefaultValue
            // receives the initial empty value.
            if (doc.DestinationType == DestinationType.DbArchive)
            {
              Field field = m_docType.Fields[row.Cells["Name"].Value.ToString()];

              try
              {
                // Number and character fields keep the grid's displayed text. Any other type is
                // converted by GetCorrectValue, keyed on the lower-cased name from GetFieldType.
                if (field.FieldType == (int)DBQuery.Common.DataType.NUMBER)
                {
                  defaultValue = row.Cells["DefaultValue"].Text;
                }
                else if (field.FieldType == (int)DBQuery.Common.DataType.CHARACTERS)
                {
                  defaultValue = row.Cells["DefaultValue"].Text;
                }
                else
                {
                  defaultValue = ZALBEREN.Globalization.UIFactory.GetCorrectValue(GetFieldType(field.FieldType).ToLower(), row.Cells["DefaultValue"].Text);
                }
              }
              catch (Exception exc)
              {
                // On a conversion error the exception text is shown and the row is skipped, so
                // that field keeps its previous value in the copy.
                MessageBox.Show(exc.ToString());
                defaultValue = "";
                continue;
              }
            }
            else
            {
              defaultValue = row.Cells["DefaultValue"].Value.ToString();
            }
            UpdateDefaultValue(ref batch, ref doc, tableName, row.Cells["Name"].Value.ToString(), defaultValue);
          }
        }
        catch
        {
        }
      }
      // first update the master document
      if (imgChanged)
      {
        // The local page shadows the form's page field. It is found by name inside the reloaded
        // document.
        var page = doc.Pages.Find(item => item.Name == this.page.Name);
        page.ScanImage = _scanImage;
      }



      // Index 0 is treated as the master document, and saving it pushes its values to the other
      // documents.
      int idx = batch.Documents.FindIndex(item => item.Name == doc.Name);
      // To hold the modification date of the document changed.
      batch.Documents[ idx ].lDocVerified = this.document.lDocVerified;
      if (idx == 0)
      {
        // We are changing the master document. Let's do the propagation.
        Propagation( ref batch );
      }

      errMsg = "";
      // The batch is written to its Path joined with Name by a backslash. Any text left in errMsg
      // aborts the save before the form's state is replaced.
      batch.Write(batch.Path + "\\" + batch.Name, ref errMsg);
      if (errMsg != "")
      {
        MessageBoxEx.MessageBoxEx.ShowErrorMessage(errMsg, Application.ProductName);
        return false;
      }
      // After a successful write, the form adopts the saved document. documentIndex and batchIndex
      // are 1-based, hence the minus one.
      DbScannerHelper.UpdateBatches(batch);
      // Refresh document with the new one.
      this.document = doc;
      // Let's update the new copy of the document, too.
      this.batch.Documents[this.documentIndex - 1] = this.document;
      this.batches[this.batchIndex - 1] = this.batch;
      // isNewDoc is set before BuildGrid rebuilds the grid from the saved document, and isDirty is
      // cleared only after the rebuild.
      isNewDoc = true;
      this.BuildGrid(this.document);
      isDirty = false;
      return true;
    }
    /// <summary>
    /// The parameterless overload always validates.
    /// </summary>
    private bool SaveChanges()
    {
      return SaveChanges(false);
    }

    /// <summary>
    /// Copies DefaultValue from the master document to every other document, for each field of the
    /// profile's first table flagged DataPropagation. A document lacking the field is skipped. Each
    /// updated document also replaces the same-named entry in the form's batch, so the viewer sees
    /// propagated values without reloading.
    /// </summary>
    private void Propagation( ref Batch originalBatch )
    {
      Document m = originalBatch.Documents[0];
      foreach (DestinationField dfProfile in originalBatch.Profile.Tables[0].Fields)
      {
        // Find data in master document
        DestinationField dfm = m.DestinationFields.Find(item => item.FieldName == dfProfile.FieldName);
        //Now find the field in the rest of the documents.
        if (dfProfile.DataPropagation)
        {
          // Do it
          for (int i = 1; i < originalBatch.Documents.Count; i++)
          {
            DestinationField df = originalBatch.Documents[i].DestinationFields.Find(item => item.FieldName == dfProfile.FieldName);
            // Note that the field may not be there. This can happen when we have multiple document types in one batch.
            if (df != null && dfm != null)
            {
              df.DefaultValue = dfm.DefaultValue;
              string docName = originalBatch.Documents[i].Name;
              int index = this.batch.Documents.FindIndex(item => item.Name == docName);
              if (index >= 0)
              {
                this.batch.Documents[index] = originalBatch.Documents[i];
              }
            }
          }
        }
      }
    }
    #endregion
    #region frmViewBatch_FormClosing

    /// <summary>
    /// Position and size are saved only in Normal state. The window state and dock layout are saved
    /// for Normal or Maximized, so a minimized form stores nothing.
    /// </summary>
    private void frmViewBatch_FormClosing(object sender, FormClosingEventArgs e)
    {
      if (this.WindowState == FormWindowState.Normal || this.WindowState == FormWindowState.Maximized)
      {
        if (this.WindowState == FormWindowState.Normal)
        {
          SyriRia.RegEdit.SaveSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbScanner\ViewBatch", "Left", this.Left);
          SyriRia.RegEdit.SaveSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbScanner\ViewBatch", "Top", this.Top);
          SyriRia.RegEdit.SaveSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbScanner\ViewBatch", "Width", this.Width);
          SyriRia.RegEdit.SaveSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbScanner\ViewBatch", "Height", this.Height);
        }
        SyriRia.RegEdit.SaveSetting(@"HKEY_CURRENT_USER\Software\ElviRa\DbScanner\ViewBatch", "State", (int)this.WindowState);
        // The dock layout goes to a per-user file in the temp folder. Any existing file is deleted
        // before SaveAsXML writes the new one.
        string DockFile = System.IO.Path.GetTempPath() + DbScannerHelper.m_username + "_PanelSettingsViewBatch";
        if (File.Exists(DockFile))
        {
          File.Delete(DockFile);
        }
        ultraDockManager1.SaveAsXML(DockFile);
      }
      // Both viewers release their images and are disposed on every close, whatever the Tag says.
      imvFront.CloseImage();
      imvBack.CloseImage();
      imvFront.Dispose();
      imvBack.Dispose();
      // A Tag of "CloseFromMain" skips the review prompt and the closed-flag update.
      if ((string)this.Tag != "CloseFromMain")
      {
        // Because the && chain short-circuits, the question is asked only in image review mode,
        // for a batch that is neither validated nor invalid and was not aborted. Answering Yes
        // marks the batch Reviewed.
        if (!IsValidated &&
            this.batch.State != BatchState.Invalid &&
            (this.toolName == "tbiImageReview") &&
            !abort &&
            MessageBox.Show(ZALBEREN.Globalization.MessageFactory.GetString("ImageReviewedConfirm", "Would you like to mark this batch as having all images scanned correctly?"), this.batch.Name, MessageBoxButtons.YesNo) == DialogResult.Yes)
        {
          UpdateBatchState(BatchState.Reviewed);
        }
        // isClosed ensures the flags are reset only once, even if closing is triggered again.
        if (!isClosed)
        {
          isClosed = true;
          IsValidated = false;
        }
      }
    }
    #endregion

    #region ConnectDbArchive
    private void ConnectDbArchive()
    {
      try
      {
        // The server is contacted only when no connection is flagged. Any exception from the
        // attempt is caught, so the form continues without a connection.
        if (!DbScannerHelper.isConnectDbArchive && !DbScannerHelper.ConnectDbArchiveServer())
        {
          MessageBoxEx.MessageBoxEx.ShowErrorMessage("Cannot connect to DbArchive Server", Application.ProductName);
        }
      }
      catch
      {
      }
    }
    #endregion
    #region ToolbarHotKey

    private void frmViewBatch_KeyPress(object sender, KeyPressEventArgs e)
    {
      ButtonTool tbiNext = this.tbmMain.Tools["tbiNext"] as ButtonTool;
      ButtonTool tbiPrevious = this.tbmMain.Tools["tbiPrevious"] as ButtonTool;
      // Keystrokes are ignored while a grid cell is being edited, so typing 'n' or 'p' into a cell
      // does not change pages.
      if ( (gvwTableDetail.CurrentState & UltraGridState.InEdit) != 0 )
      {
        return;
      }
      // ',' or 'p' goes back and '.' or 'n' goes forward, each only while the matching toolbar
      // button is enabled.
      if ((e.KeyChar == ',' || e.KeyChar == 'p') && tbiPrevious.SharedProps.Enabled)
      {
        this.GotoPreviousPage();
      }
      else if ((e.KeyChar == '.' || e.KeyChar == 'n') && tbiNext.SharedProps.Enabled)
      {
        this.GotoNextPage();
      }
    }
    #endregion
    #region gridRowActivate

    private void gvwTableDetail_AfterRowActivate(object sender, EventArgs e)
    {

      // _rowIndex records the index of the row the user last activated.
      _rowIndex = this.gvwTableDetail.ActiveRow.Index;
    }
    #endregion
    #region gridBeforeCellListDropDown
    private void gvwTableDetail_BeforeCellListDropDown(object sender, CancelableCellEventArgs e)
    {

    }
    #endregion

    #endregion

    private void frmViewBatch_KeyUp(object sender, KeyEventArgs e)
    {
      if (e.KeyCode == System.Windows.Forms.Keys.F1)
      {
        // F1 opens the help topic, and Handled stops further processing of the key.
        SyriRia.HelpFile.GetHelp(this, "1", "", "mniHelp");
        e.Handled = true;
      }
    }


    #region Dispose
    protected override void Dispose(bool disposing)
    {
      // Designer components are disposed only on explicit disposal, not during finalization.
      if (disposing && (components != null))
      {
        components.Dispose();
      }
      base.Dispose(disposing);
    }
    #endregion
  }
}
