/*
 * Provides a base Form that fixes the order of lifecycle hooks for subclasses, which override the
 * empty virtual methods. On load it runs instance setup, then the base load, which raises the Load
 * event, then restores saved form state, loads data and populates it. On closing it saves form
 * state before the base closing logic.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace SolviFen.Presentation
{
    public class BaseForm : Form
    {
        public BaseForm()
        {
        }

        #region Overrides

        protected override void OnLoad(EventArgs e)
        {
            // Runs before base.OnLoad, so Load event handlers already see an initialized instance.
            InitializeInstance();
            base.OnLoad(e);
            LoadFormState();
            // LoadData runs before PopulateData, so an override of PopulateData can rely on what
            // LoadData set up.
            LoadData();
            PopulateData();
        }

        protected override void OnFormClosing(FormClosingEventArgs e)
        {
            // Runs before base.OnFormClosing raises FormClosing, so state is saved even if a
            // handler then cancels the close.
            SaveFormState();

            base.OnFormClosing(e);
        }

        #endregion

        #region Virtuals

        protected virtual void InitializeInstance(){}

        protected virtual void PopulateData(){}

        //Load Data
        protected virtual void LoadData() { }

        //Save States
        protected virtual void SaveFormState() { }

        //Load States
        protected virtual void LoadFormState() { }

        #endregion

        #region Defaults
        #region Variables

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources =
                new System.ComponentModel.ComponentResourceManager(typeof(BaseForm));
            this.SuspendLayout();
            // 
            // BaseForm
            // 
            this.ClientSize = new System.Drawing.Size(284, 264);
            this.Icon = ((System.Drawing.Icon) (resources.GetObject("$this.Icon")));
            this.Name = "BaseForm";
            this.ResumeLayout(false);
        }
        #endregion

        #endregion


    }
}
