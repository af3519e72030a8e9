/*
 * Loads and saves the list of fax columns. GetAll reads the NumCols count under Settings\FaxAdmin.
 * A count of zero, or a missing value, gives a fixed set of fourteen columns. Any other count
 * makes it read that many numbered subkeys. SaveColumns removes the whole FaxAdmin key and writes
 * it again, so what it saves is what GetAll reads back next. Both sides agree on subkey names of
 * the form Column1, Column2 and so on, and on the text stored for each field.
 */
using System;
using System.Collections.Generic;
using SolviFen.BusinessEntities;
using SolviFen.BusinessEntities.Enum;

namespace SolviFen.DataAccess
{
    /// <summary>
    /// Reads and writes the fax list's column layout under Settings\FaxAdmin of
    /// SolviFenConstants.SolviFenRegistryPath, with one ColumnN subkey per column.
    /// </summary>
    public class ColumnPropertyDAC
    {
        /// <summary>
        /// Returns the stored layout as an array. It falls back to GenerateDefaultColumn when
        /// nothing usable is stored. It never returns null.
        /// </summary>
        public ColumnProperty[] GetAll()
        {
            List<ColumnProperty> columnProperties = new List<ColumnProperty>();
            // The public GetSetting overload returns null, not the "0" passed here, when the key
            // or value is missing. Convert.ToInt32(null) gives 0, so a missing NumCols also leads
            // to the defaults. A NumCols that is not numeric throws FormatException.
            string configFile = SystemSettingHelper.GetSetting(SolviFenConstants.SolviFenRegistryPath, "Settings\\FaxAdmin", "NumCols", "0");
            int numberOfColum = Convert.ToInt32(configFile);
            if (numberOfColum == 0)
            {
                columnProperties = GenerateDefaultColumn();
            }
            else
            {
                columnProperties = LoadColumnsFromRegistry(numberOfColum);
            }
            return columnProperties.ToArray();
        }

        /// <summary>
        /// Builds one ColumnProperty for each subkey from Column1 to ColumnN, in subkey order. Each
        /// field is parsed from the string stored by SaveColumns.
        /// </summary>
        private List<ColumnProperty> LoadColumnsFromRegistry(int numberOfColum)
        {
            List<ColumnProperty> columnProperties = new List<ColumnProperty>();
            string column = string.Empty;
            string columnName = string.Empty;
            string size = string.Empty;
            string visible = string.Empty;
            string position = string.Empty;

            ColumnProperty columnProperty = null;

            // This key is passed as the parent to GetSetting, which opens each ColumnN beneath it.
            // If FaxAdmin is missing it is null, and every field then comes back null.
            Microsoft.Win32.RegistryKey regColumn = SolviFenConstants.SolviFenRegistryPath.OpenSubKey("Settings\\FaxAdmin");
            for (int i = 0; i < numberOfColum; i++)
            {
                // The subkey numbers start at 1 while the loop index starts at 0. For example, i =
                // 0 reads Column1, matching the numbering that SaveColumns writes.
                column = string.Format("Column{0}", i + 1);

                columnName = SystemSettingHelper.GetSetting(regColumn, column, "Name", string.Empty);
                size = SystemSettingHelper.GetSetting(regColumn, column, "Size", string.Empty);
                visible = SystemSettingHelper.GetSetting(regColumn, column, "Visible", "false");
                position = SystemSettingHelper.GetSetting(regColumn, column, "Position", "1");

                columnProperty = new ColumnProperty();
                columnProperty.Name = columnName;
                // Only an empty string maps to 1. A missing value arrives as null, passes this
                // test and is turned into 0 by Convert.ToInt32.
                columnProperty.Position = (position != string.Empty ? Convert.ToInt32(position) : 1);
                // The match is exact and case-sensitive against "True". This round-trips because
                // SaveColumns writes bool.ToString(), which gives "True" or "False". A hand-edited
                // "true" reads as hidden.
                columnProperty.Visible = (visible == bool.TrueString ? true : false);
                // The value is parsed as a decimal and then truncated, so "99.7" gives 99. A
                // missing value (null) gives 0.
                columnProperty.Size = (size != null ? (int)Convert.ToDecimal(size) : 0);

                columnProperties.Add(columnProperty);
            }
            return columnProperties;
        }

        /// <summary>
        /// Builds the fallback layout: fourteen columns with positions 1 to 14. The first nine are
        /// visible, with Request ID 50 wide and the rest 100 wide. The last five are hidden with
        /// size 0.
        /// </summary>
        private List<ColumnProperty> GenerateDefaultColumn()
        {
            List<ColumnProperty> columnProperties = new List<ColumnProperty>();
            ColumnProperty columnProperty = new ColumnProperty();
            
            // Request ID
            columnProperty.Name = SolviFenConstants.REQUEST_ID;
            columnProperty.Size = 50;
            columnProperty.Visible = true;
            columnProperty.Position = 1;
            columnProperties.Add(columnProperty);

            // Name
            columnProperty = new ColumnProperty();
            columnProperty.Name = SolviFenConstants.TO_NAME;
            columnProperty.Size = 100;
            columnProperty.Visible = true;
            columnProperty.Position = 2;
            columnProperties.Add(columnProperty);

            // Fax Number
            columnProperty = new ColumnProperty();
            columnProperty.Name = SolviFenConstants.TO_FAX_NO;
            columnProperty.Size = 100;
            columnProperty.Visible = true;
            columnProperty.Position = 3;
            columnProperties.Add(columnProperty);

            // Subject
            columnProperty = new ColumnProperty();
            columnProperty.Name = SolviFenConstants.FAX_SUBJECT;
            columnProperty.Size = 100;
            columnProperty.Visible = true;
            columnProperty.Position = 4;
            columnProperties.Add(columnProperty);

            // Date Sent
            columnProperty = new ColumnProperty();
            columnProperty.Name = SolviFenConstants.DATE_SENT;
            columnProperty.Size = 100;
            columnProperty.Visible = true;
            columnProperty.Position = 5;
            columnProperties.Add(columnProperty);


            // Fax status
            columnProperty = new ColumnProperty();
            columnProperty.Name = SolviFenConstants.FAX_STATUS;
            columnProperty.Size = 100;
            columnProperty.Visible = true;
            columnProperty.Position = 6;
            columnProperties.Add(columnProperty);

            // Num pages
            columnProperty = new ColumnProperty();
            columnProperty.Name = SolviFenConstants.NUM_PAGES;
            columnProperty.Size = 100;
            columnProperty.Visible = true;
            columnProperty.Position = 7;
            columnProperties.Add(columnProperty);

            // From
            columnProperty = new ColumnProperty();
            columnProperty.Name = SolviFenConstants.FROM_NAME;
            columnProperty.Size = 100;
            columnProperty.Visible = true;
            columnProperty.Position = 8;
            columnProperties.Add(columnProperty);

            // Company
            columnProperty = new ColumnProperty();
            columnProperty.Name = SolviFenConstants.COMPANY_NAME;
            columnProperty.Size = 100;
            columnProperty.Visible = true;
            columnProperty.Position = 9;
            columnProperties.Add(columnProperty);

            // User Login Name
            columnProperty = new ColumnProperty();
            columnProperty.Name = SolviFenConstants.USER_NAME;
            // From here on, columns are hidden with width 0. They stay in the list so that a user
            // can turn them on later through the saved layout.
            columnProperty.Size = 0;
            columnProperty.Visible = false;
            columnProperty.Position = 10;
            columnProperties.Add(columnProperty);

            // Fax Group
            columnProperty = new ColumnProperty();
            columnProperty.Name = SolviFenConstants.FAX_GROUP;
            columnProperty.Size = 0;
            columnProperty.Visible = false;
            columnProperty.Position = 11;
            columnProperties.Add(columnProperty);

            // Printer
            columnProperty = new ColumnProperty();
            columnProperty.Name = SolviFenConstants.FAX_PRINTER;
            columnProperty.Size = 0;
            columnProperty.Visible = false;
            columnProperty.Position = 12;
            columnProperties.Add(columnProperty);

            // Cover Sheet
            columnProperty = new ColumnProperty();
            columnProperty.Name = SolviFenConstants.FAX_COVER_SHEET;
            columnProperty.Size = 0;
            columnProperty.Visible = false;
            columnProperty.Position = 13;
            columnProperties.Add(columnProperty);

            // Priority
            columnProperty = new ColumnProperty();
            columnProperty.Name = SolviFenConstants.FAX_PRIORITY;
            columnProperty.Size = 0;
            columnProperty.Visible = false;
            columnProperty.Position = 14;
            columnProperties.Add(columnProperty);

            return columnProperties;
        }

        /// <summary>
        /// Replaces the stored layout with the given array. The array order sets the ColumnN
        /// numbers, while each column's own Position value is stored as it is. Saving an empty
        /// array writes NumCols "0", so the next GetAll returns the defaults.
        /// </summary>
        public void SaveColumns(ColumnProperty[] columns)
        {
            string column;
            // Save new columns 
            Microsoft.Win32.RegistryKey subKey = SolviFenConstants.SolviFenRegistryPath.OpenSubKey("Settings", true);
            // Removing the whole FaxAdmin tree first means no ColumnN subkeys are left over from
            // an earlier, longer layout. If Settings cannot be opened, subKey is null and nothing
            // is deleted.
            SystemSettingHelper.DeleteSetting(subKey, "FaxAdmin");
            SolviFenConstants.SolviFenRegistryPath.CreateSubKey("Settings\\FaxAdmin");

            // NumCols is written before the columns. It always equals the number of ColumnN
            // subkeys written below.
            SystemSettingHelper.WriteSetting(SolviFenConstants.SolviFenRegistryPath, "Settings\\FaxAdmin", "NumCols", columns.Length.ToString());

            int index = 0;
            for (index = 0; index < columns.Length; index++)
            {
                column = string.Format("Column{0}", index + 1);
                // This gives a relative path such as Settings\FaxAdmin\Column3. WriteSetting
                // creates that subkey when it does not exist.
                column = string.Format(@"{0}\{1}", "Settings\\FaxAdmin", column);

                SystemSettingHelper.WriteSetting(SolviFenConstants.SolviFenRegistryPath, column, "Name", columns[index].Name);
                SystemSettingHelper.WriteSetting(SolviFenConstants.SolviFenRegistryPath, column, "Size", columns[index].Size + string.Empty);
                SystemSettingHelper.WriteSetting(SolviFenConstants.SolviFenRegistryPath, column, "Visible", columns[index].Visible.ToString());
                // Size and Position are stored as decimal integer text, which
                // LoadColumnsFromRegistry parses back.
                SystemSettingHelper.WriteSetting(SolviFenConstants.SolviFenRegistryPath, column, "Position", columns[index].Position + string.Empty);
            }
        }
    }
}
