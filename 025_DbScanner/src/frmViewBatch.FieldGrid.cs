/*
 * Shows a document's destination fields in an editable grid and checks the values typed into it.
 * BuildGrid copies each field into a five-column DataTable, picking the display name and an
 * input-type code by the profile's destination (DbCapture, Indeterminate, or a document type). It
 * then binds the table, attaches value lists, sets the enabled state and restores the active row.
 * gvwTableDetail_InitializeRow picks an editor for each row from that code and calls
 * CheckValidateCell, which stores any error as a column error on the row's DataRow; CellChange
 * runs the check again and ValidateAllCell gathers the stored errors. The key handlers keep the
 * cursor on the DefaultValue column and share the _IsInEdit flag with the click and before-action
 * handlers.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows.Forms;
using Infragistics.Win.UltraWinGrid;
using DbScanner.BusinessEntities;
using DbScanner.Helpers;
using ZALBEREN.Globalization;
using System.Collections;
using Infragistics.Win;
using DbCapAdmin;
using DBQuery.BusinessEntity;
using System.Data;
using System.Web;
using DBQuery.BusinessLogic;


namespace DbScanner
{
    public partial class frmViewBatch : System.Windows.Forms.Form
    {
        /// <summary>
        /// Returns at once unless isNewDoc is set; otherwise it rebuilds dt and binds it. Any
        /// exception is shown in a message box with its target site and stack trace and is not
        /// rethrown.
        /// </summary>
        private void BuildGrid(Document document)
        {
            try
            {

                DataRow row; int type;
                if (!isNewDoc) { return; }
                // Captured before the rebuild so the row that was active can be reactivated once
                // the new rows are bound.
                int rowIndex = _rowIndex;
                // Assigns a fresh, empty table to dt, so rows from an earlier build are dropped;
                // the returned reference is not needed here.
                BuildDbArchiveTable();

                // Populate the dataTable with document fields
                if (document != null)
                {
                    // For the Indeterminate and document-type branches this table name is copied
                    // into each row's DestinationName, and CheckValidateCell later loads the
                    // document type from that value.
                    dt.TableName = document.DestinationName;
                    if (document.ParentBatch.Profile.Destination == DestinationType.DbCapture)
                    {

                        // Stored in the profileCapture field, which gvwTableDetail_InitializeRow
                        // reuses and reloads only when it is null.
                        profileCapture = DbScannerHelper.SelectProfileByName(document.ParentBatch.Profile.SelectedTable);

                        foreach (DestinationField field in document.DestinationFields)
                        {
                            type = Helpers.DbScannerHelper.GetDbCaptureDataType(field.FieldName, profileCapture);

                            row = dt.NewRow();
                            row["Name"] = field.FieldName;

                            // Always use the display name instead of the name
                            DbCapAdmin.FieldData dbFieldData = profileCapture.Fields.Find(item => item.Name == field.FieldName);
                            if (dbFieldData != null)
                            {
                                // Written back onto the document's DestinationField, not only into
                                // the row. A field that the capture profile doesn't list falls
                                // back to its own FieldName.
                                field.DisplayName = dbFieldData.DisplayName;
                            }
                            else
                            {
                                field.DisplayName = field.FieldName;
                            }
                            // Display names are HTML-decoded before display, so "&amp;" shows as
                            // "&".
                            row["DisplayName"] = HttpUtility.HtmlDecode(field.DisplayName);
                            row["InputType"] = type;
                            row["DefaultValue"] = field.DefaultValue;
                            // CheckValidateCell looks for this fixed "DbCapture" mark to choose
                            // its date check for these rows.
                            row["DestinationName"] = "DbCapture";
                            dt.Rows.Add(row);
                        }
                    }
                    else if (document.ParentBatch.Profile.Destination == DestinationType.Indeterminate)
                    {
                        foreach (DbScanner.BusinessEntities.DestinationField field in document.DestinationFields)
                        {
                            row = dt.NewRow();
                            row["Name"] = field.FieldName;
                            row["DisplayName"] = GetFieldDisplayName(document.DestinationName, field.FieldName);
                            // ARCH_DATE gets code "10" and every other field gets "9".
                            // gvwTableDetail_InitializeRow gives code 10 the cboDate editor and
                            // any other code a text editor.
                            if (field.FieldName == "ARCH_DATE") { row["InputType"] = "10"; } else { row["InputType"] = "9"; }
                            row["DefaultValue"] = field.DefaultValue;
                            row["DestinationName"] = dt.TableName;
                            dt.Rows.Add(row);
                        }
                    }
                    else
                    {
                        // Get DocType
                        DBQuery.BusinessEntity.DocumentType instDocType =
                        DbScannerHelper.BuildDocumentTypeField(document.DestinationName);
                        // Without a document type the method returns before dt is bound, so the
                        // grid keeps whatever data source it had.
                        if (instDocType == null) { gvwTableDetail.EndUpdate(); return; }



                        foreach (DestinationField field in document.DestinationFields)
                        {
                            row = dt.NewRow();
                            row["Name"] = field.FieldName;

                            // Find destination field
                            DBQuery.BusinessEntity.Field docTypeField = instDocType.Fields.Find(
                                   item => item.FieldName == field.FieldName);
                            // Fields the document type doesn't define are skipped, so the grid can
                            // have fewer rows than DestinationFields.
                            if (docTypeField == null) { continue; }

                            row["DisplayName"] = docTypeField.FieldDisplayName;
                            // The numeric FieldType is stored as text because the InputType column
                            // is a string column. gvwTableDetail_InitializeRow turns it back into
                            // a number with int.Parse.
                            row["InputType"] = docTypeField.FieldType;

                            if (docTypeField.FieldType == 15)
                            {
                                row["DefaultValue"] = field.DefaultValue;
                            }
                            else
                            {
                                row["DefaultValue"] = field.DefaultValue;

                            }

                            row["DestinationName"] = dt.TableName;
                            dt.Rows.Add(row);
                        }
                    }

                }
                else
                {
                    // Execution goes on after the message. The empty table is still bound below,
                    // and the null check further down disables the grid and both buttons.
                    MessageBox.Show("Null document");
                }

                // *** GRid view management
                gvwTableDetail.BeginUpdate();
                // Row synchronization stays suspended while the data source is swapped and value
                // lists are assigned. It is resumed just before EndUpdate.
                gvwTableDetail.SuspendRowSynchronization();
                gvwTableDetail.DataSource = dt;


                //
                //finds configured field with combobox list and sets the grid ui accordingly
                //
                FormatGridView(DestinationType.DbArchive);
                // Cleared so that value lists added by an earlier build, for example one started
                // by Cancel, don't stay in the layout next to the ones added below.
                gvwTableDetail.DisplayLayout.ValueLists.Clear();
                for (int j = 0; j < gvwTableDetail.Rows.Count; j++)
                {
                    //  find the profile associated with the batch
                    ScanProfile batchScanProfile = m_ProfileList.GetProfileById(document.ParentBatch.Profile.ProfileId);

                    // profile wasn't found
                    if (batchScanProfile == null)
                    {
                        MessageBox.Show("Unable to find profile for batch " + document.ParentBatch.Name);
                        Close();
                        return;
                    }

                    // find the destination table assocaited with a profile.  in the case of a single
                    // table it is easy, we get the table.  but if theree are multiple, then we need the table
                    // that is associated with the current document.

                    DestinationTable batchDestinationTable = null;
                    // With one table, that table is used whatever its name. With several, it is
                    // matched on TableName, and if none matches the row gets no value list.
                    if (batchScanProfile.Tables.Count == 1)
                    {
                        batchDestinationTable = batchScanProfile.Tables[0];
                    }
                    else
                    {
                        batchDestinationTable = batchScanProfile.Tables.Find(item => item.TableName == document.DestinationName);
                    }

                    if (batchDestinationTable != null)
                    {
                        String fieldName = gvwTableDetail.Rows[j].Cells["Name"].Text;

                        // find the database field that matches the current grid's field
                        DestinationField destinationField = batchDestinationTable.Fields.Find(
                            item => item.FieldName == fieldName);

                        // A lookup drop-down registered for the field takes precedence over the
                        // field's ItemList, and such cells always get the DropDownList style.
                        if (destinationField != null && lookupDropDowns.ContainsKey(destinationField.FieldName))
                        {
                            gvwTableDetail.Rows[j].Cells["DefaultValue"].ValueList = lookupDropDowns[destinationField.FieldName];
                            gvwTableDetail.Rows[j].Cells["DefaultValue"].Style = ColumnStyle.DropDownList;
                        }
                        //
                        // the cell's associated database field has a set of fixed values
                        // so we build a set of strings to displayu
                        //
                        else if (destinationField != null && destinationField.ItemList != null && destinationField.ItemList.Count > 0)
                        {
                            // The list is keyed by the field name, which is why the value lists
                            // are cleared before this loop.
                            ValueList myValuelist = gvwTableDetail.DisplayLayout.ValueLists.Add(fieldName);

                            if (myValuelist != null)
                            {
                                foreach (DropdownItem item in destinationField.ItemList)
                                {
                                    // Only item.Value is added, so each entry's stored value and
                                    // its shown text are the same.
                                    myValuelist.ValueListItems.Add(item.Value);
                                }
                            }

                            gvwTableDetail.Rows[j].Cells["DefaultValue"].ValueList = myValuelist;

                            // DropdownList input limits the cell to the listed values. Any other
                            // input type gets the DropDown style, which also accepts typed text.
                            if (destinationField.InputType == FieldInputType.DropdownList)
                            {
                                gvwTableDetail.Rows[j].Cells["DefaultValue"].Style = ColumnStyle.DropDownList;
                            }
                            else
                            {
                                gvwTableDetail.Rows[j].Cells["DefaultValue"].Style = ColumnStyle.DropDown;
                            }

                        }
                    }
                }

                if (document == null || document.ParentBatch.State == BatchState.Validated)
                    gvwTableDetail.Enabled = btnOK.Enabled = btnCancel.Enabled = false;
                else
                    gvwTableDetail.Enabled = btnOK.Enabled = btnCancel.Enabled = true;

                // A negative index becomes 99999, so no cell is activated unless the grid has more
                // rows than that. For example, rowIndex 2 with five rows activates the third row's
                // DefaultValue cell.
                if (rowIndex < 0) rowIndex = 99999;
                if (gvwTableDetail.Rows.Count > rowIndex)
                {
                    gvwTableDetail.Focus();
                    gvwTableDetail.ActiveCell = gvwTableDetail.Rows[rowIndex].Cells["DefaultValue"];
                }

                gvwTableDetail.ResumeRowSynchronization();
                gvwTableDetail.EndUpdate();
            }
            catch (Exception ex)
            {

                MessageBox.Show(ex.Message + Environment.NewLine + "-- " + ex.TargetSite + "--" + Environment.NewLine + ex.StackTrace);


            }
        }

        /// <summary>
        /// Looks only in the profile's first table, so the profile needs at least one table.
        /// Returns an empty string when no field has that name.
        /// </summary>
        private string GetDisplayNameFromScanProfile(ScanProfile scanProfile, string fieldName)
        {
            DestinationField findField = scanProfile.Tables[0].Fields.Find(item => item.FieldName == fieldName);

            if (findField != null) { return findField.DisplayName; }
            return "";
        }

        /// <summary>
        /// All five columns are strings, so input-type codes are compared as text in
        /// CheckValidateCell and parsed with int.Parse in gvwTableDetail_InitializeRow.
        /// </summary>
        private DataTable BuildDbArchiveTable()
        {
            dt = new DataTable("Destination");
            dt.Columns.Add("Name", typeof(string));
            dt.Columns.Add("DisplayName", typeof(string));
            dt.Columns.Add("InputType", typeof(string));
            dt.Columns.Add("DefaultValue", typeof(string));
            dt.Columns.Add("DestinationName", typeof(string));
            return dt;
        }

        private void FormatGridView(DestinationType destination)
        {
            // Every setting is made on the band at index band of the bound layout, so it must be
            // called after dt is assigned as DataSource.
            gvwTableDetail.DisplayLayout.Bands[band].ColHeadersVisible = true;
            gvwTableDetail.DisplayLayout.Bands[band].Columns["DisplayName"].Header.Caption =
                ZALBEREN.Globalization.MessageFactory.GetString("FieldName");
            gvwTableDetail.DisplayLayout.Bands[band].Columns["DisplayName"].CellClickAction = CellClickAction.CellSelect;
            gvwTableDetail.DisplayLayout.Bands[band].Columns["DisplayName"].Width = 140;

            gvwTableDetail.DisplayLayout.Bands[band].Columns["Name"].Hidden = true;

            gvwTableDetail.DisplayLayout.Bands[band].Columns["InputType"].Header.Caption = "Input Type";
            gvwTableDetail.DisplayLayout.Bands[band].Columns["InputType"].Hidden = true;

            gvwTableDetail.DisplayLayout.Bands[band].Columns["DefaultValue"].Header.Caption =
                ZALBEREN.Globalization.MessageFactory.GetString("FieldValue");
            gvwTableDetail.DisplayLayout.Bands[band].Columns["DefaultValue"].Width = 100;

            gvwTableDetail.DisplayLayout.Bands[band].Columns["DestinationName"].Hidden = true;
        }

        /// <summary>
        /// Runs for each grid row. It hides the row if the profile's table settings say so, picks
        /// an editor from the input type, disables the cell per DisableOnViewScreen, and then
        /// validates the row. Rows with fewer than three cells are left as they are.
        /// </summary>
        void gvwTableDetail_InitializeRow(object sender, InitializeRowEventArgs e)
        {
            if (e.Row.Cells.Count < 3)
            {
                return;
            }
            int InputType = 0;

            // Any failure in this block is ignored and the row stays visible. That includes a
            // missing profile, or a field the table settings don't list, whose Find returns null
            // before .Hide is read.
            try
            {
                //Check the field configuration and determine if we need to hide fields

                ScanProfile scanProf = m_ProfileList.GetProfileById(document.ParentBatch.Profile.ProfileId);

                DestinationTable tableSetting = null;
                if (document.ParentBatch.Profile.Destination == DestinationType.DbCapture)
                {
                    // For DbCapture the table is matched on its DisplayName; for the other
                    // destinations it is matched on TableName.
                    tableSetting = scanProf.Tables.Find(item => item.DisplayName == document.DestinationName);
                }
                else
                {
                    tableSetting = scanProf.Tables.Find(item => item.TableName == document.DestinationName);
                }

                if (tableSetting != null)
                {
                    if (tableSetting.Fields.Find(item => item.FieldName == e.Row.Cells["Name"].Text).Hide)
                    {
                        e.Row.Hidden = true;
                    }
                }
            }
            catch
            {
            }

            // For DbCapture rows the type is worked out again from profileCapture by field name
            // instead of being read from the InputType cell. Codes 3, 100, 101 and 102 get the
            // date editor.
            if (document.ParentBatch.Profile.Destination == DestinationType.DbCapture)
            {
                // Get profile used and establish correct field data type.
                if (profileCapture == null)
                {
                    profileCapture = DbScannerHelper.SelectProfileByName(document.ParentBatch.Profile.SelectedTable);
                }

                InputType = Helpers.DbScannerHelper.GetDbCaptureDataType(e.Row.Cells["Name"].Text, profileCapture);

                if (InputType.Equals(3) || InputType.Equals(100) || InputType.Equals(101) || InputType.Equals(102))
                {
                    e.Row.Cells["DefaultValue"].Column.EditorControl = cboDate;
                    e.Row.Cells["DefaultValue"].EditorControl = cboDate;
                }
                else
                {
                    // Column.EditorControl is set on the shared column, so each row overwrites it.
                    // Date rows also set their own cell-level editor, so they keep cboDate.
                    e.Row.Cells["DefaultValue"].Column.EditorControl = txtString;
                    e.Row.Cells["DefaultValue"].Style = ColumnStyle.Edit;
                }
            }
            else if (document.ParentBatch.Profile.Destination == DestinationType.Indeterminate)
            {
                // For Indeterminate rows this text is the "10" or "9" that BuildGrid wrote, so
                // only ARCH_DATE gets the date editor.
                InputType = int.Parse(e.Row.Cells["InputType"].Text);
                if (InputType.Equals(10))
                {
                    e.Row.Cells["DefaultValue"].Column.EditorControl = cboDate;
                    e.Row.Cells["DefaultValue"].EditorControl = cboDate;
                }
                else
                {
                    e.Row.Cells["DefaultValue"].Column.EditorControl = txtString;
                    e.Row.Cells["DefaultValue"].Style = ColumnStyle.Edit;
                }
            }
            else
            {
                InputType = int.Parse(e.Row.Cells["InputType"].Text);
                if (InputType.Equals(10))
                {
                    e.Row.Cells["DefaultValue"].Column.EditorControl = cboDate;
                    e.Row.Cells["DefaultValue"].EditorControl = cboDate;
                }
                else if (InputType.Equals(11))
                {
                    // Code 11 gets cboTime, but only at column level; no cell-level editor is set
                    // for it.
                    e.Row.Cells["DefaultValue"].Column.EditorControl = cboTime;
                }
                else
                {
                    e.Row.Cells["DefaultValue"].Column.EditorControl = txtString;
                    // The Edit style is set only when no value list is attached, so a drop-down
                    // style already on the cell is kept.
                    if (e.Row.Cells["DefaultValue"].ValueList == null) { e.Row.Cells["DefaultValue"].Style = ColumnStyle.Edit; }
                }
            }

            CheckDisableOnView(e.Row.Cells["DefaultValue"], e.Row.Cells["Name"].Text);
            // A space prompt character shows unfilled mask positions as blanks.
            e.Row.Cells["DefaultValue"].Column.PromptChar = ' ';

            { CheckValidateCell(e.Row); }
        }

        /// <summary>
        /// Check for fields that are disable for edit in the Document Scanner
        /// </summary>
        /// <param name="cell"></param>
        /// <param name="name"></param>
        private void CheckDisableOnView(UltraGridCell cell, string name)
        {
            // Checks only the first table of displayBatch's profile and disables the cell when a
            // matching field has DisableOnViewScreen. Any exception is ignored and the cell stays
            // editable.
            try
            {
                // Check for DisableOnView
                foreach (DbScanner.BusinessEntities.DestinationField field in displayBatch.Profile.Tables[0].Fields)
                {
                    if (field.FieldName == name && field.DisableOnViewScreen)
                    {
                        cell.Activation = Activation.Disabled;
                    }
                }

            }
            catch
            {
            }
        }


        /// <summary>
        /// Works out an error message for the row's DefaultValue and stores it with SetColumnError
        /// on the bound DataRow; an empty message clears the error. An Indeterminate document gets
        /// the ARCH_DATE check, rows marked "DbCapture" get a date parse, and all other rows are
        /// checked against their document type.
        /// </summary>
        void CheckValidateCell(UltraGridRow row)
        {
            try
            {
                // The grid is bound to dt, so each row's ListObject is a DataRowView over one of
                // dt's rows.
                DataRowView rowData = (DataRowView)row.ListObject;
                string value = row.Cells["DefaultValue"].Text;

                string msg = "";

                // Rows of an Indeterminate document hold its table name, not a fixed mark, so its
                // destination type picks this branch.
                if (document.DestinationType == DestinationType.Indeterminate)
                {
                    // Check ARCH_DATE
                    if (rowData["Name"].ToString() == "ARCH_DATE")
                    {

                        value = row.Cells["DefaultValue"].Text;
                        DateTime testarchDate = new DateTime();
                        if (!value.Equals(string.Empty))
                        {
                            // When parsing fails, testarchDate keeps its DateTime default of day
                            // 1, month 1, year 1. The check below therefore rejects text that
                            // doesn't parse and also text that parses to exactly that date.
                            DateTime.TryParse(value, out testarchDate);

                            if (value != "" && testarchDate.Day == 1 && testarchDate.Month == 1 && testarchDate.Year == 1)
                            {
                                msg = "Invalid date";
                            }

                        }
                    }
                }
                else if (rowData["DestinationName"].ToString() == "DbCapture")
                {
                    if (rowData["InputType"].ToString() == "3" || rowData["InputType"].ToString() == "100" ||
                       rowData["InputType"].ToString() == "101" || rowData["InputType"].ToString() == "102")
                    {
                        value = row.Cells["DefaultValue"].Text;
                        DateTime testDate = new DateTime();
                        // An empty value passes. Any non-empty value must parse as a date, or the
                        // row gets "Invalid date".
                        if (value != "" && !DateTime.TryParse(value, out testDate))
                        {
                            msg = "Invalid date";
                        }
                    }
                }
                else
                {
                    // The document type is loaded again by destination name on every call and
                    // stored in m_docType; the field is then looked up by the row's Name.
                    m_docType =
                    DbScannerHelper.BuildDocumentTypeField(rowData["DestinationName"].ToString());

                    DBQuery.BusinessEntity.Field docField =
                        m_docType.Fields[rowData["Name"].ToString()];

                    // Validate text from edit box.  Need the formatted value.
                    try
                    {
                        // Type 15, which GetFieldType calls "UTF8", is converted with
                        // SyriRia.DbLoginIf.ToUTF8. Other types go through
                        // UIFactory.GetCorrectValue with the lower-cased type name, for example 10
                        // becomes "date". If conversion throws, the exception is shown and an
                        // empty string is validated instead.
                        if (docField.FieldType == 15)
                        {
                            value = SyriRia.DbLoginIf.ToUTF8(row.Cells["DefaultValue"].Text);
                        }
                        else
                        {
                            value = ZALBEREN.Globalization.UIFactory.GetCorrectValue(
                                         GetFieldType(docField.FieldType).ToLower(), row.Cells["DefaultValue"].Text);
                        }
                    }
                    catch (Exception e)
                    {
                        MessageBox.Show(e.ToString());
                        value = "";
                    }

                    // Validation uses the field's FieldNum and the destination name. FormatError
                    // then puts the field name into the returned message.
                    msg = DbScannerHelper.ValidateCurrentCell(
                        value, Convert.ToInt32(docField.FieldNum), rowData["DestinationName"].ToString());

                    msg = FormatError(msg, row.Cells["Name"].Value + string.Empty);
                }


                if (msg != "")
                {
                    rowData.Row.SetColumnError("DefaultValue", msg);
                }
                else
                {
                    rowData.Row.SetColumnError("DefaultValue", string.Empty);
                }

            }
            catch (Exception er) { MessageBox.Show(er.ToString()); }
        }

        /// <summary>
        /// When user press the OK button, we need ot validate all cells before closing
        /// the form.
        /// </summary>
        string ValidateAllCell()
        {
            // Builds one message from every row whose DefaultValue has a stored column error, each
            // as display name, a colon and the error. Returns an empty string when no row has an
            // error. Only rows that CheckValidateCell has already run on can have an error.
            string errMessage = string.Empty;
            bool isError = false;

            foreach (UltraGridRow row in gvwTableDetail.Rows)
            {
                DataRowView rowData = (DataRowView)row.ListObject;
                try
                {
                    // A row without an error returns an empty string here. An exception while
                    // reading a row skips that row.
                    if (rowData.Row.GetColumnError("DefaultValue") != string.Empty)
                    {
                        isError = true;
                        errMessage += rowData["DisplayName"].ToString() + ": "
                            + rowData.Row.GetColumnError("DefaultValue");
                    }
                }
                catch
                {
                }
            }
            if (!isError)
            {//when there is no error, reset error message to empty
                errMessage = string.Empty;
            }
            return errMessage;
        }

        #region Field's type conversion
        /// <summary>
        /// Maps codes 0 to 15 to type names using object.Equals, so only a boxed int matches. For
        /// example, a boxed short 10 returns "" and so does any code above 15, while a null
        /// argument throws.
        /// </summary>
        public string GetFieldType(object objValue)
        {
            if (objValue.Equals(0))
                return "UNKNOWN";
            if (objValue.Equals(1))
                return "INTEGER";
            if (objValue.Equals(2))
                return "INT32";
            if (objValue.Equals(3))
                return "INT16";
            if (objValue.Equals(4))
                return "INT8";
            if (objValue.Equals(5))
                return "BYTE";
            if (objValue.Equals(6))
                return "WORD";
            if (objValue.Equals(7))
                return "DWORD";
            if (objValue.Equals(8))
                return "FLOATING_POINT";
            if (objValue.Equals(9))
                return "STRING";
            if (objValue.Equals(10))
                return "DATE";
            if (objValue.Equals(11))
                return "TIME";
            if (objValue.Equals(12))
                return "BLOB";
            if (objValue.Equals(13))
                return "CURRENCY";
            if (objValue.Equals(14))
                return "ASCII";
            if (objValue.Equals(15))
                return "UTF8";

            return "";
        }
        /// <summary>
        /// When the text contains a line break, only the part after the first colon following it is
        /// kept. For example, "Err\r\nF:bad" becomes "bad". Each remaining colon is then replaced
        /// by the field name plus ": ", so "Bad:x" with field "Amt" becomes "BadAmt: x".
        /// </summary>
        private string FormatError(string s, string fieldName)
        {
            int pos = s.IndexOf("\r\n");
            if (!pos.Equals(-1))
            {
                s = s.Substring(pos);
                int pos2 = s.IndexOf(":");
                if (!pos2.Equals(-1))
                    s = s.Substring(pos2 + 1);
            }
            s = s.Replace(":", fieldName + ": ");
            return s;
        }


        #endregion

        #region Integration with management console

        /// <summary>
        /// Send back the toolbar status
        /// </summary>
        void SetScanWizardToolbarStatus()
        {
            // Does nothing unless ToolbarName is set. DialogResult is set to OK before it is
            // added, so the table always carries OK. On a form shown with ShowDialog, setting
            // DialogResult also closes the form.
            if (ToolbarName != null)
            {
                hasParam = new Hashtable();
                DialogResult = System.Windows.Forms.DialogResult.OK;
                hasParam.Add("ToolbarName", ToolbarName);
                hasParam.Add("dlgResult", DialogResult);
                hasParam.Add("Close", Tag);

                // Send back batch
                hasParam.Add("SelectedBatch", batches);
                // Send back the Validated status
                hasParam.Add("IsValidated", IsValidated ? "1" : "0");
                cw(hasParam);
            }

        }

        protected void UpdateDefaultValue(ref Batch originalBatch, ref Document doc,
                                    string tableName, string fieldName, string defaultValue)
        {
            // Only the first field with a matching name is updated; when no field matches, the
            // document is left unchanged.
            DestinationField targetField = doc.DestinationFields.Find(item => item.FieldName == fieldName);
            if (targetField != null)
            {
                targetField.DefaultValue = defaultValue;
            }
        }
        #endregion

        #region waitcursor manipulation
        /// <summary>
        /// To display hourglass while waiting
        /// </summary>
        /// <param name="enabled"></param>
        private void WaitCursorEnabled(bool enabled)
        {
            if (enabled)
                Cursor = Cursors.WaitCursor;
            else
                Cursor = Cursors.Default;
        }
        #endregion
        /// <summary>
        /// Enter while editing commits the cell and opens the next row's DefaultValue, dropping
        /// open its list for drop-down styles. On the last row it clears _IsInEdit instead. Enter
        /// while not editing starts editing. Ctrl+Tab moves up, Shift+Tab is treated as Up, and Tab
        /// or Down moves down. Handled keys are marked so the grid doesn't also act on them.
        /// </summary>
        private void gvwTableDetail_KeyDown(object sender, KeyEventArgs e)
        {
            Keys key = e.KeyCode;
            UltraGridRow activeRow;

            if (key == Keys.Enter)
            {
                if ((gvwTableDetail.CurrentState & UltraGridState.InEdit) != 0)
                {
                    activeRow = gvwTableDetail.ActiveCell.Row;
                    gvwTableDetail.PerformAction(UltraGridAction.ExitEditMode);
                    // Index is compared with Rows.Count - 1 so the move to Rows[Index + 1] never
                    // runs past the last row. For example, with five rows, row index 4 stops here.
                    if (activeRow.Index < gvwTableDetail.Rows.Count - 1)
                    {
                        gvwTableDetail.ActiveCell = gvwTableDetail.Rows[activeRow.Index + 1].Cells["DefaultValue"];
                        if (gvwTableDetail.ActiveCell != null &&
                            (gvwTableDetail.ActiveCell.Style == ColumnStyle.DropDown ||
                             gvwTableDetail.ActiveCell.Style == ColumnStyle.DropDownList))
                        {
                            gvwTableDetail.PerformAction(UltraGridAction.EnterEditModeAndDropdown);
                        }
                        else
                        {
                            gvwTableDetail.PerformAction(UltraGridAction.EnterEditMode);
                        }
                    }
                    else
                    {
                        _IsInEdit = false;
                    }

                }
                else
                {
                    gvwTableDetail.PerformAction(UltraGridAction.EnterEditMode);
                    _IsInEdit = true;
                }
                e.Handled = true;
                return;
            }
            else if (key == Keys.Tab && e.Control)
            {
                try
                {
                    gvwTableDetail.PerformAction(UltraGridAction.AboveCell, false, false);
                    e.Handled = true;

                    // Unlike Up and Down, Ctrl+Tab only starts editing again when _IsInEdit was
                    // already set.
                    if (_IsInEdit) { gvwTableDetail.PerformAction(UltraGridAction.EnterEditMode, false, false); }

                }
                catch { }
                return;
            }
            if (key == Keys.Tab && e.Shift) key = Keys.Up;

            switch (key)
            {
                case Keys.Up:
                    try
                    {
                        // The flag is set before the move so that editing starts in the new cell.
                        // The move raises gvwTableDetail_BeforePerformAction, which clears the
                        // flag when the active cell is row 0, column 0, and editing then does not
                        // start again.
                        _IsInEdit = true;
                        gvwTableDetail.PerformAction(UltraGridAction.AboveCell, false, false);
                        e.Handled = true;
                        // If the move lands on a column other than DefaultValue, NextCellByTab
                        // steps forward so the cursor stays on the editable column.
                        if (gvwTableDetail.ActiveCell.Column.Key != "DefaultValue")
                        {
                            gvwTableDetail.PerformAction(UltraGridAction.NextCellByTab);
                        }
                        if (_IsInEdit) { gvwTableDetail.PerformAction(UltraGridAction.EnterEditMode, false, false); }

                    }
                    catch { }
                    break;
                case Keys.Tab:
                case Keys.Down:
                    try
                    {
                        _IsInEdit = true;
                        gvwTableDetail.PerformAction(UltraGridAction.BelowCell, false, false);
                        e.Handled = true;
                        if (gvwTableDetail.ActiveCell.Column.Key != "DefaultValue")
                        {
                            gvwTableDetail.PerformAction(UltraGridAction.NextCellByTab);
                        }
                        if (_IsInEdit) { gvwTableDetail.PerformAction(UltraGridAction.EnterEditMode, false, false); }

                    }
                    catch { }
                    break;
                // Right is not marked handled, so the grid's own handling of the key still
                // applies.
                case Keys.Right:
                    break;
            }
        }

        private void gvwTableDetail_KeyPress(object sender, KeyPressEventArgs e)
        {
        }

        private void gvwTableDetail_KeyUp(object sender, KeyEventArgs e)
        {
        }

        private void gvwTableDetail_ClickCell(object sender, ClickCellEventArgs e)
        {
            // Marks edit mode so that later arrow and Tab moves start editing in the cell they
            // reach.
            _IsInEdit = true;
        }

        /// <summary>
        /// Runs before every grid action, including those started by the key handlers. When the
        /// active cell is at row 0, column 0 it leaves edit mode and clears _IsInEdit.
        /// </summary>
        private void gvwTableDetail_BeforePerformAction(object sender, BeforeUltraGridPerformActionEventArgs e)
        {
            if (gvwTableDetail.ActiveCell != null)
            {
                if (gvwTableDetail.Rows.Count > 0 && gvwTableDetail.ActiveCell.Row.Index == 0
                    && gvwTableDetail.ActiveCell.Column.Index == 0)
                {
                    gvwTableDetail.PerformAction(UltraGridAction.ExitEditMode);
                    _IsInEdit = false; //clear the _IsInEdit flag whenever the first row exits edit mode
                }
            }
        }
        private void gvwTableDetail_CellDataError(object sender, CellDataErrorEventArgs e)
        {

            // The grid raises no error event for a value it can't accept and leaves edit mode
            // instead of holding the user in the cell.
            e.RaiseErrorEvent = false;
            e.StayInEditMode = false;
        }

        private void gvwTableDetail_CellChange(object sender, CellEventArgs e)
        {
            // Marks unsaved changes, then validates the active row on every change so its column
            // error follows what is being typed.
            isDirty = true;

            try
            {
                CheckValidateCell(gvwTableDetail.ActiveRow);
            }
            catch (Exception er)
            {
                MessageBox.Show(er.ToString());
            }
        }


        private void btnCancel_Click(object sender, EventArgs e)
        {
            // Rebuilds the grid from the document's own DefaultValue fields, so values typed only
            // into the grid are replaced. This has an effect only while isNewDoc is true, because
            // BuildGrid returns at once otherwise.
            BuildGrid(document);
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            SaveChanges();
        }
    }

}
