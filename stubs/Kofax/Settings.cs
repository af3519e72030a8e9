// Stand-in for the settings machinery of the Kofax ImageControls: the controls' settings (the properties of a
// given category) are read from and written to a section of an ini file, and edited in a plain dialog that
// stands in for the controls' own property dialogs.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace KofaxStandIn
{
    internal static class Settings
    {
        private static List<PropertyDescriptor> Properties(object control, string[] categories)
        {
            List<PropertyDescriptor> list = new List<PropertyDescriptor>();
            foreach (PropertyDescriptor p in TypeDescriptor.GetProperties(control))
                if (!p.IsReadOnly && Array.IndexOf(categories, p.Category) >= 0)
                    list.Add(p);
            return list;
        }

        public static void Write(object control, string file, string section, string suffix, params string[] categories)
        {
            foreach (PropertyDescriptor p in Properties(control, categories))
                Win32.Kernel32.WritePrivateProfileString(section, p.Name + suffix, p.Converter.ConvertToInvariantString(p.GetValue(control)), file);
        }

        /// <summary>Reads the settings the section holds; a missing file is an error, a missing key keeps the value.</summary>
        public static void Read(object control, string file, string section, string suffix, params string[] categories)
        {
            if (!File.Exists(Win32.Kernel32.ProfilePath(file)))
                throw new FileNotFoundException("Settings file not found", file);
            foreach (PropertyDescriptor p in Properties(control, categories))
            {
                StringBuilder value = new StringBuilder(255);
                if (Win32.Kernel32.GetPrivateProfileString(section, p.Name + suffix, "", value, 255, file) > 0)
                    p.SetValue(control, p.Converter.ConvertFromInvariantString(value.ToString()));
            }
        }

        /// <summary>Shows the settings of the categories, one row each; OK applies them, Cancel leaves them.</summary>
        public static bool Edit(object control, string title, params string[] categories)
        {
            List<PropertyDescriptor> props = Properties(control, categories);
            List<Control> editors = new List<Control>();
            using (Form form = new Form())
            {
                form.Text = title;
                form.FormBorderStyle = FormBorderStyle.FixedDialog;
                form.StartPosition = FormStartPosition.CenterScreen;
                form.MinimizeBox = form.MaximizeBox = form.ShowInTaskbar = false;
                int y = 10;
                foreach (PropertyDescriptor p in props)
                {
                    form.Controls.Add(new Label { Text = p.Name, Location = new Point(10, y + 3), AutoSize = true });
                    Control editor;
                    object value = p.GetValue(control);
                    if (p.PropertyType == typeof(bool))
                        editor = new CheckBox { Checked = (bool)value };
                    else if (p.PropertyType.IsEnum)
                    {
                        ComboBox combo = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList };
                        combo.Items.AddRange(Enum.GetNames(p.PropertyType));
                        combo.SelectedItem = value.ToString();
                        editor = combo;
                    }
                    else
                        editor = new TextBox { Text = p.Converter.ConvertToInvariantString(value) };
                    editor.Location = new Point(180, y);
                    editor.Width = 160;
                    form.Controls.Add(editor);
                    editors.Add(editor);
                    y += 28;
                }
                Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(180, y + 10) };
                Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel, Location = new Point(265, y + 10) };
                form.Controls.Add(ok);
                form.Controls.Add(cancel);
                form.AcceptButton = ok;
                form.CancelButton = cancel;
                form.ClientSize = new Size(360, y + 45);
                if (form.ShowDialog() != DialogResult.OK)
                    return false;
                for (int i = 0; i < props.Count; i++)
                {
                    Control editor = editors[i];
                    if (editor is CheckBox)
                        props[i].SetValue(control, ((CheckBox)editor).Checked);
                    else
                        props[i].SetValue(control, props[i].Converter.ConvertFromInvariantString(editor.Text));
                }
                return true;
            }
        }
    }
}
