/*
 * A Windows Forms user control, registered for COM with a fixed GUID and ProgID, that builds a
 * document viewer screen. InitializeComponent creates the controls, suspends layout, and
 * configures a top toolbar of image buttons through two small helpers. It then sets up a
 * horizontal split whose upper panel is custom-painted and whose lower panel holds an annotation
 * list view. Button clicks, the paint, splitter, column-width, timer, load and resize events are
 * all routed to handler methods of this partial class.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Web;
using System.Net.Security;
using System.Security.Cryptography.X509Certificates;
using System.Threading;

namespace DbWebQViewer
{
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("FE53DC5B-1A9F-37BB-9EF1-EB8B49946F6F")]
    [ProgId("DbWebQViewer.uctlViewer")]
    public partial class uctlViewer : UserControl
    {
        private const string m_const_asc_name = "ASCII";

        private ToolStrip tbDisplay;
        private ToolStripButton tbbtnZoomIn;
        private ToolStripButton tbbtnZoomOut;
        private ToolStripSeparator toolStripSeparator2;
        private ToolStripButton tbbtnZoom100;
        private ToolStripButton tbbtnFitWidth;
        private ToolStripButton tbbtnFitPage;
        private ToolStripSeparator toolStripSeparator1;
        private ToolStripButton tbbtnRotateLeft;
        private ToolStripButton tbbtnRotateRight;
        private ToolStripSeparator toolStripSeparator3;
        private ToolStripButton tbbtnFirst;
        private ToolStripButton tbbtnPrevious;
        private ToolStripButton tbbtnNext;
        private ToolStripButton tbbtnLast;
        private ToolStripSeparator toolStripSeparator4;
        private ToolStripSeparator toolStripSeparator5;
        private ToolStripButton tbbtnLinkNavigate;
        private ToolStripSeparator toolStripSeparator6;
        private ToolStripComboBox tbcbLinks;
        private ToolStripSeparator toolStripSeparator7;
        private ToolStripButton tbbtnDisplayAnnotations;
        private ToolStripButton tbbtnCreateAnnotation;
        private ToolStripButton tbbtnSelectAnnotation;
        private ToolStripContainer toolStripContainer1;
        private SplitContainer splitContainer1;
        private Splitter splitter1;
        private ListView lvAnnotations;
        private ToolStripButton tbbtnAnnotationTable;
        private ContextMenuStrip mnurcAnnotLv;
        private ToolStripMenuItem mnuitAnnotEdit;
        private ToolStripMenuItem mnuitAnnotDelete;
        private ToolStripMenuItem mnuitAnnotExport;
        private ToolStripButton tbbtnFrontBack;
        private ToolStripButton tbbtnViewDuplex;
        private ImageList imageList1;
        private System.Windows.Forms.Timer timer1;
        private ToolStripButton tbbtnFindText;
        private System.Windows.Forms.Timer timer2;
        private ToolStripButton tbbtnFax;
        private ToolStripSplitButton tbbtnFaxSplit;
        private ToolStripMenuItem tbmnuFaxSelection;
        private ToolStripMenuItem tbmnuFaxDocument;
        private ToolStripButton tbbtnMail;
        private ToolStripSplitButton tbbtnMailSplit;
        private ToolStripMenuItem tbmnuMailSelection;
        private ToolStripMenuItem tbmnuMailDocument;
        private ToolStripButton tbbtnPrint;
        private ToolStripSplitButton tbbtnPrintSplit;
        private ToolStripMenuItem tbmnuPrintSelection;
        private ToolStripMenuItem tbmnuPrintDocument;

        /// <summary>
        /// Components created with the components container (the context menu, image list and both
        /// timers) are released by disposing that container. The base call then disposes the
        /// control and its child controls.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// The image is looked up under the button name plus ".Image", so "tbbtnZoomIn" reads
        /// "tbbtnZoomIn.Image"; a name must match its resource entry.
        /// </summary>
        private static void SetupImageButton(ToolStripButton button, ComponentResourceManager resources, string name, string text, string toolTip, bool scaleNone)
        {
            button.DisplayStyle = ToolStripItemDisplayStyle.Image;
            button.Image = (Image)resources.GetObject(name + ".Image");
            // When scaleNone is true, the image keeps its own size instead of being scaled to the
            // toolbar's 24x24 ImageScalingSize.
            if (scaleNone)
            {
                button.ImageScaling = ToolStripItemImageScaling.None;
            }
            // Magenta pixels in the bitmap are drawn as transparent.
            button.ImageTransparentColor = Color.Magenta;
            button.Name = name;
            button.Size = new Size(28, 28);
            button.Text = text;
            // A null toolTip leaves ToolTipText at whatever the button already has.
            if (toolTip != null)
            {
                button.ToolTipText = toolTip;
            }
        }

        private static void SetupSeparator(ToolStripSeparator separator, string name)
        {
            separator.Name = name;
            // A height of 31 matches the toolbar height set in InitializeComponent.
            separator.Size = new Size(6, 31);
        }

        /// <summary>
        /// All items are constructed before any layout is suspended. Layout is then suspended on
        /// each container, from the inner ones outward, so the many property changes cause no
        /// repeated relayout. It is resumed at the end, with PerformLayout applied to the toolbar
        /// and its container panel.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(uctlViewer));
            this.tbDisplay = new ToolStrip();
            this.toolStripSeparator1 = new ToolStripSeparator();
            this.tbbtnFindText = new ToolStripButton();
            this.tbbtnZoomIn = new ToolStripButton();
            this.tbbtnZoomOut = new ToolStripButton();
            this.toolStripSeparator2 = new ToolStripSeparator();
            this.tbbtnZoom100 = new ToolStripButton();
            this.tbbtnFitWidth = new ToolStripButton();
            this.tbbtnFitPage = new ToolStripButton();
            this.toolStripSeparator3 = new ToolStripSeparator();
            this.tbbtnRotateLeft = new ToolStripButton();
            this.tbbtnRotateRight = new ToolStripButton();
            this.toolStripSeparator4 = new ToolStripSeparator();
            this.tbbtnFirst = new ToolStripButton();
            this.tbbtnPrevious = new ToolStripButton();
            this.tbbtnNext = new ToolStripButton();
            this.tbbtnLast = new ToolStripButton();
            this.tbbtnFrontBack = new ToolStripButton();
            this.tbbtnViewDuplex = new ToolStripButton();
            this.toolStripSeparator5 = new ToolStripSeparator();
            this.tbbtnLinkNavigate = new ToolStripButton();
            this.tbcbLinks = new ToolStripComboBox();
            this.toolStripSeparator6 = new ToolStripSeparator();
            this.toolStripSeparator7 = new ToolStripSeparator();
            this.tbbtnDisplayAnnotations = new ToolStripButton();
            this.tbbtnSelectAnnotation = new ToolStripButton();
            this.tbbtnAnnotationTable = new ToolStripButton();
            this.tbbtnCreateAnnotation = new ToolStripButton();
            this.toolStripContainer1 = new ToolStripContainer();
            this.splitContainer1 = new SplitContainer();
            this.lvAnnotations = new ListView();
            this.splitter1 = new Splitter();
            this.mnurcAnnotLv = new ContextMenuStrip(this.components);
            this.mnuitAnnotEdit = new ToolStripMenuItem();
            this.mnuitAnnotDelete = new ToolStripMenuItem();
            this.mnuitAnnotExport = new ToolStripMenuItem();
            this.imageList1 = new ImageList(this.components);
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.timer2 = new System.Windows.Forms.Timer(this.components);
            this.tbDisplay.SuspendLayout();
            this.toolStripContainer1.ContentPanel.SuspendLayout();
            this.toolStripContainer1.TopToolStripPanel.SuspendLayout();
            this.toolStripContainer1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.mnurcAnnotLv.SuspendLayout();
            this.SuspendLayout();

            // tbDisplay
            this.tbDisplay.Dock = DockStyle.None;
            this.tbDisplay.GripStyle = ToolStripGripStyle.Hidden;
            this.tbDisplay.ImageScalingSize = new Size(24, 24);
            this.tbDisplay.Items.AddRange(new ToolStripItem[] {
                this.toolStripSeparator1,
                this.tbbtnFindText,
                this.tbbtnZoomIn,
                this.tbbtnZoomOut,
                this.toolStripSeparator2,
                this.tbbtnZoom100,
                this.tbbtnFitWidth,
                this.tbbtnFitPage,
                this.toolStripSeparator3,
                this.tbbtnRotateLeft,
                this.tbbtnRotateRight,
                this.toolStripSeparator4,
                this.tbbtnFirst,
                this.tbbtnPrevious,
                this.tbbtnNext,
                this.tbbtnLast,
                this.tbbtnFrontBack,
                this.tbbtnViewDuplex,
                this.toolStripSeparator5,
                this.tbbtnLinkNavigate,
                this.tbcbLinks,
                this.toolStripSeparator6,
                this.toolStripSeparator7,
                this.tbbtnDisplayAnnotations,
                this.tbbtnSelectAnnotation,
                this.tbbtnAnnotationTable,
                this.tbbtnCreateAnnotation });
            this.tbDisplay.Location = new Point(3, 0);
            this.tbDisplay.Name = "tbDisplay";
            this.tbDisplay.Size = new Size(779, 31);
            this.tbDisplay.TabIndex = 1;
            this.tbDisplay.Text = "Document Display";

            SetupSeparator(this.toolStripSeparator1, "toolStripSeparator1");

            SetupImageButton(this.tbbtnFindText, resources, "tbbtnFindText", "Find Text", null, true);
            this.tbbtnFindText.Click += new EventHandler(this.tbbtnFindText_Click);

            SetupImageButton(this.tbbtnZoomIn, resources, "tbbtnZoomIn", "Zoom In", "Zoom In", true);
            this.tbbtnZoomIn.Click += new EventHandler(this.tbbtnZoomIn_Click);

            SetupImageButton(this.tbbtnZoomOut, resources, "tbbtnZoomOut", "Zoom Out", "Zoom Out", true);
            this.tbbtnZoomOut.Click += new EventHandler(this.tbbtnZoomOut_Click);

            SetupSeparator(this.toolStripSeparator2, "toolStripSeparator2");

            SetupImageButton(this.tbbtnZoom100, resources, "tbbtnZoom100", "Actual Size", "Actual Size", true);
            this.tbbtnZoom100.Click += new EventHandler(this.tbbtnZoom100_Click);

            SetupImageButton(this.tbbtnFitWidth, resources, "tbbtnFitWidth", "Fit Width", "Fit Width", true);
            this.tbbtnFitWidth.Click += new EventHandler(this.tbbtnFitWidth_Click);

            SetupImageButton(this.tbbtnFitPage, resources, "tbbtnFitPage", "Fit Page", "Fit Page", true);
            this.tbbtnFitPage.Click += new EventHandler(this.tbbtnFitPage_Click);

            SetupSeparator(this.toolStripSeparator3, "toolStripSeparator3");

            SetupImageButton(this.tbbtnRotateLeft, resources, "tbbtnRotateLeft", "Rotate Left", "Rotate Left", true);
            this.tbbtnRotateLeft.Click += new EventHandler(this.tbbtnRotateLeft_Click);

            SetupImageButton(this.tbbtnRotateRight, resources, "tbbtnRotateRight", "Rotate Right", "Rotate Right", true);
            this.tbbtnRotateRight.Click += new EventHandler(this.tbbtnRotateRight_Click);

            SetupSeparator(this.toolStripSeparator4, "toolStripSeparator4");

            SetupImageButton(this.tbbtnFirst, resources, "tbbtnFirst", "First Page", "First Page", true);
            this.tbbtnFirst.Click += new EventHandler(this.tbbtnFirst_Click);

            SetupImageButton(this.tbbtnPrevious, resources, "tbbtnPrevious", "Previous Page", "Previous Page", true);
            this.tbbtnPrevious.Click += new EventHandler(this.tbbtnPrevious_Click);

            SetupImageButton(this.tbbtnNext, resources, "tbbtnNext", "Next Page", "Next Page", true);
            this.tbbtnNext.Click += new EventHandler(this.tbbtnNext_Click);

            SetupImageButton(this.tbbtnLast, resources, "tbbtnLast", "Last Page", "Last Page", true);
            this.tbbtnLast.Click += new EventHandler(this.tbbtnLast_Click);

            SetupImageButton(this.tbbtnFrontBack, resources, "tbbtnFrontBack", "Toggle Front and Back", null, true);
            this.tbbtnFrontBack.Click += new EventHandler(this.tbbtnFrontBack_Click);

            SetupImageButton(this.tbbtnViewDuplex, resources, "tbbtnViewDuplex", "View Front and Back", null, true);
            this.tbbtnViewDuplex.Click += new EventHandler(this.tbbtnViewDuplex_Click);

            SetupSeparator(this.toolStripSeparator5, "toolStripSeparator5");

            SetupImageButton(this.tbbtnLinkNavigate, resources, "tbbtnLinkNavigate", "Navigate to Link", "Navigate to Link", true);
            this.tbbtnLinkNavigate.Click += new EventHandler(this.tbbtnLinkNavigate_Click);

            // tbcbLinks
            this.tbcbLinks.DropDownStyle = ComboBoxStyle.DropDownList;
            this.tbcbLinks.Name = "tbcbLinks";
            this.tbcbLinks.Size = new Size(200, 31);
            this.tbcbLinks.ToolTipText = "Document Links";

            SetupSeparator(this.toolStripSeparator6, "toolStripSeparator6");
            SetupSeparator(this.toolStripSeparator7, "toolStripSeparator7");

            SetupImageButton(this.tbbtnDisplayAnnotations, resources, "tbbtnDisplayAnnotations", "Display Annotations", null, true);
            this.tbbtnDisplayAnnotations.Click += new EventHandler(this.tbbtnDisplayAnnotations_Click);

            SetupImageButton(this.tbbtnSelectAnnotation, resources, "tbbtnSelectAnnotation", "Select Annotation Mode", null, true);
            this.tbbtnSelectAnnotation.Click += new EventHandler(this.tbbtnSelectAnnotation_Click);

            SetupImageButton(this.tbbtnAnnotationTable, resources, "tbbtnAnnotationTable", "Annotation Table", null, false);
            this.tbbtnAnnotationTable.Click += new EventHandler(this.tbbtnAnnotationTable_Click);

            SetupImageButton(this.tbbtnCreateAnnotation, resources, "tbbtnCreateAnnotation", "Insert Annotation", null, true);
            this.tbbtnCreateAnnotation.Click += new EventHandler(this.tbbtnCreateAnnotation_Click);

            // toolStripContainer1
            this.toolStripContainer1.ContentPanel.AutoScroll = true;
            this.toolStripContainer1.ContentPanel.Controls.Add(this.splitContainer1);
            this.toolStripContainer1.ContentPanel.Controls.Add(this.splitter1);
            this.toolStripContainer1.ContentPanel.Size = new Size(938, 314);
            this.toolStripContainer1.Dock = DockStyle.Fill;
            this.toolStripContainer1.Location = new Point(0, 0);
            this.toolStripContainer1.Name = "toolStripContainer1";
            this.toolStripContainer1.Size = new Size(938, 345);
            this.toolStripContainer1.TabIndex = 2;
            this.toolStripContainer1.Text = "toolStripContainer1";
            this.toolStripContainer1.TopToolStripPanel.Controls.Add(this.tbDisplay);

            // splitContainer1
            this.splitContainer1.Dock = DockStyle.Fill;
            this.splitContainer1.Location = new Point(3, 0);
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Orientation = Orientation.Horizontal;
            this.splitContainer1.Panel1.Paint += new PaintEventHandler(this.splitContainer1_Panel1_Paint);
            this.splitContainer1.Panel2.Controls.Add(this.lvAnnotations);
            this.splitContainer1.Size = new Size(935, 314);
            this.splitContainer1.SplitterDistance = 201;
            this.splitContainer1.TabIndex = 1;
            this.splitContainer1.SplitterMoved += new SplitterEventHandler(this.splitContainer1_SplitterMoved);

            // lvAnnotations
            this.lvAnnotations.Dock = DockStyle.Fill;
            this.lvAnnotations.FullRowSelect = true;
            this.lvAnnotations.GridLines = true;
            this.lvAnnotations.Location = new Point(0, 0);
            this.lvAnnotations.MultiSelect = false;
            this.lvAnnotations.Name = "lvAnnotations";
            this.lvAnnotations.Size = new Size(935, 109);
            this.lvAnnotations.TabIndex = 0;
            this.lvAnnotations.UseCompatibleStateImageBehavior = false;
            this.lvAnnotations.View = View.Details;
            this.lvAnnotations.ColumnWidthChanged += new ColumnWidthChangedEventHandler(this.lvAnnotations_ColumnWidthChanged);

            // splitter1
            this.splitter1.Location = new Point(0, 0);
            this.splitter1.Name = "splitter1";
            this.splitter1.Size = new Size(3, 314);
            this.splitter1.TabIndex = 0;
            this.splitter1.TabStop = false;

            // mnurcAnnotLv
            this.mnurcAnnotLv.Items.AddRange(new ToolStripItem[] {
                this.mnuitAnnotEdit,
                this.mnuitAnnotDelete,
                this.mnuitAnnotExport });
            this.mnurcAnnotLv.Name = "mnurcAnnotLv";
            this.mnurcAnnotLv.Size = new Size(167, 70);

            // mnuitAnnotEdit
            this.mnuitAnnotEdit.Name = "mnuitAnnotEdit";
            this.mnuitAnnotEdit.ShortcutKeys = Keys.Control | Keys.E;
            this.mnuitAnnotEdit.Size = new Size(166, 22);
            this.mnuitAnnotEdit.Text = "Edit";
            this.mnuitAnnotEdit.Click += new EventHandler(this.mnuitAnnotEdit_Click);

            // mnuitAnnotDelete
            this.mnuitAnnotDelete.Name = "mnuitAnnotDelete";
            this.mnuitAnnotDelete.ShortcutKeys = Keys.Control | Keys.D;
            this.mnuitAnnotDelete.Size = new Size(166, 22);
            this.mnuitAnnotDelete.Text = "Delete";
            this.mnuitAnnotDelete.Click += new EventHandler(this.mnuitAnnotDelete_Click);

            // mnuitAnnotExport
            this.mnuitAnnotExport.Name = "mnuitAnnotExport";
            this.mnuitAnnotExport.Size = new Size(166, 22);
            this.mnuitAnnotExport.Text = "Export Annotations";
            this.mnuitAnnotExport.Click += new EventHandler(this.mnuitAnnotExport_Click);

            // imageList1
            this.imageList1.ImageStream = (ImageListStreamer)resources.GetObject("imageList1.ImageStream");
            this.imageList1.TransparentColor = Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "duplex-doc-toggle-front-back-24.png");
            this.imageList1.Images.SetKeyName(1, "duplex-doc-toggle-front-back-reversed-24.png");
            this.imageList1.Images.SetKeyName(2, "Send (Email) Forward24.png");
            this.imageList1.Images.SetKeyName(3, "FaxMachine24.png");
            this.imageList1.Images.SetKeyName(4, "Printer24.png");

            // timers
            this.timer1.Tick += new EventHandler(this.timer1_Tick);
            this.timer2.Tick += new EventHandler(this.timer2_Tick);

            // uctlViewer
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.toolStripContainer1);
            this.Name = "uctlViewer";
            this.Size = new Size(938, 345);
            this.Load += new EventHandler(this.uctlViewer_Load);
            this.Resize += new EventHandler(this.uctlViewer_Resize);
            this.tbDisplay.ResumeLayout(false);
            this.tbDisplay.PerformLayout();
            this.toolStripContainer1.ContentPanel.ResumeLayout(false);
            this.toolStripContainer1.TopToolStripPanel.ResumeLayout(false);
            this.toolStripContainer1.TopToolStripPanel.PerformLayout();
            this.toolStripContainer1.ResumeLayout(false);
            this.toolStripContainer1.PerformLayout();
            this.splitContainer1.Panel2.ResumeLayout(false);
            this.splitContainer1.ResumeLayout(false);
            this.mnurcAnnotLv.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        /// <summary>
        /// Reads and writes m_mime directly, with no validation, so null or any string is stored as
        /// given.
        /// </summary>
        public string MIME
        {
            get { return m_mime; }
            set { m_mime = value; }
        }
    }
}
