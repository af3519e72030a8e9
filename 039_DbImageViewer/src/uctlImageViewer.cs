/*
 * An image viewing control that keeps one decoded image and its backing memory stream and shows
 * the selected page through one page-to-client transform. The mouse can zoom, draw annotations or
 * edit them. Every change of size, zoom, fit, rotation, header or page goes through LayoutImage,
 * which sets the scroll range and repaints. Painting, hit testing, band conversion and the text
 * editor all use ImageToClient or its inverse, so annotations are kept in stored page pixels and
 * follow every turn and zoom. Creations, edits and deletions are reported through the events with
 * the annotation's list index.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;
using System.Windows.Forms;

namespace DbImageViewer
{
    /// <summary>
    /// The index passed is the annotation's position in Annotations: Count - 1 after a creation,
    /// IndexOf at an edit, and the position it held just before removal for AnnotationDeleted,
    /// which uses this delegate type too.
    /// </summary>
    public delegate void AnnotationCreated(Annotation annot, int annotidx);
    public delegate void AnnotationEdited(Annotation annot, int annotidx);
    public delegate void ZoomRegionDrawn();

    /// <summary>
    /// Shows one page of an image file or stream (TIFF with its pages, JPEG, BMP, PNG), zoomed,
    /// fitted and turned in quarter turns, with annotations drawn over it. The mouse draws bands:
    /// a zoom region, or a new annotation; in select mode an annotation is picked, moved,
    /// edited in place (double click or context menu) and deleted (Delete key or context menu).
    /// </summary>
    public class uctlImageViewer : UserControl
    {
        // Each caller names the modes in its own words, so several names share one value.
        public enum BandingEnums
        {
            /// <summary>
            /// With these values a press only ends any text edit and takes the focus.
            /// </summary>
            None = 0, Off = 0, NoBanding = 0,
            // A band zooms to its region; a press on a shown annotation selects it.
            ebmFixedBestFit = 1, BandDrawn = 1, SelectAnnotation = 1,
            // A band becomes a new annotation.
            CreateAnnotation = 2, AnnotationDrawn = 2
        }

        // Quarter turns clockwise: 025 stores the number itself, 014 casts it back.
        public enum RotationEnums
        {
            eRTNormal = 0, Rotation0 = 0, Clockwise0 = 0,
            eRT90Clockwise = 1, eRT180Clockwise = 2, eRT270Clockwise = 3
        }

        // A bookmark is drawn as a frame only; the default note is filled.
        public enum AnnotationEnum { Bookmark = 1, Default = 3 }

        /// <summary>
        /// Page fits the whole turned page into the view and Width fits its width. None keeps
        /// m_zoom as set by ZoomBy, ActualSize or a band.
        /// </summary>
        private enum FitModes { None, Page, Width }

        public event AnnotationCreated AnnotationCreated;
        public event AnnotationEdited AnnotationEdited;
        public event AnnotationCreated AnnotationDeleted;
        public event ZoomRegionDrawn ZoomRegionDrawn;

        /// <summary>
        /// GDI+ needs the stream an image was made from to stay open while the image lives, so
        /// m_stream is kept until CloseImage or Dispose.
        /// </summary>
        private Image m_image = null;
        private Stream m_stream = null;
        private string m_filename = "";
        private int m_pageidx = 0;
        private int m_pagescount = 0;
        private bool m_multipage = false;
        /// <summary>
        /// Client pixels per stored page pixel; the fit modes overwrite it in LayoutImage.
        /// </summary>
        private float m_zoom = 1f;
        private FitModes m_fit = FitModes.Page;
        private RotationEnums m_rotation = RotationEnums.eRTNormal;
        private InterpolationMode m_interpolationmode = InterpolationMode.Default;
        private BandingEnums m_bandingmode = BandingEnums.None;
        private bool m_displayheader = false;
        private bool m_displayannotations = false;
        private List<Annotation> m_annotations = new List<Annotation>();

        private bool m_bandactive = false;
        private Point m_bandstart;
        private Rectangle m_band = Rectangle.Empty;
        private Annotation m_selected = null;
        /// <summary>
        /// m_moving lasts from a left press on an annotation to the release. m_moved records
        /// whether the annotation really moved, so a plain click raises no edit.
        /// </summary>
        private bool m_moving = false;
        private bool m_moved = false;
        private Point m_dragfrom;
        private TextBox m_editor = null;
        private ContextMenuStrip m_menu;

        public uctlImageViewer()
        {
            // Selectable lets Focus take the keyboard so that the Delete key reaches OnKeyDown;
            // ResizeRedraw and double buffering repaint the whole view without flicker.
            SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw | ControlStyles.Selectable, true);
            // AutoScroll turns the AutoScrollMinSize that LayoutImage sets into scroll bars.
            AutoScroll = true;
            m_menu = new ContextMenuStrip();
            // Both items act on m_selected, which the right press has just set.
            m_menu.Items.Add("Edit", null, delegate { BeginEdit(); });
            m_menu.Items.Add("Delete", null, delegate { DeleteSelected(); });
        }

        #region Properties
        public string FileName
        {
            get { return m_filename; }
            set
            {
                string strerrmsg = "";
                // A failed open leaves the control empty, since OpenImage closes first, and its
                // message is dropped.
                if (string.IsNullOrEmpty(value))
                    CloseImage();
                else
                    OpenImage(value, ref strerrmsg);
            }
        }

        public bool MultiPage
        {
            get { return m_multipage; }
            set
            {
                m_multipage = value;
                if (m_image != null)
                {
                    CountPages();
                    LayoutImage();
                }
            }
        }

        // Out-of-range pages are clamped to the first or last page of the open image.
        public int PageIdx
        {
            get { return m_pageidx; }
            set
            {
                m_pageidx = value;
                if (m_image == null) return;
                // Example: with 5 pages, 7 gives 4 and -1 gives 0. With no image open, the value
                // is stored unclamped, and CountPages later resets it to 0.
                m_pageidx = Math.Max(0, Math.Min(value, m_pagescount - 1));
                if (HasPages())
                    m_image.SelectActiveFrame(FrameDimension.Page, m_pageidx);
                LayoutImage();
            }
        }

        public int PagesCount
        {
            get { return m_pagescount; }
            set { m_pagescount = value; }
        }

        // Size of the shown page as stored, before rotation.
        public int ImageWidth
        {
            get { return m_image == null ? 0 : m_image.Width; }
        }

        public int ImageHeight
        {
            get { return m_image == null ? 0 : m_image.Height; }
        }

        public bool FitPage
        {
            get { return m_fit == FitModes.Page; }
            set
            {
                // Clearing it turns a page fit into None but keeps a width fit.
                if (value) m_fit = FitModes.Page;
                else if (m_fit == FitModes.Page) m_fit = FitModes.None;
                LayoutImage();
            }
        }

        public RotationEnums Rotation
        {
            get { return m_rotation; }
            set { m_rotation = value; LayoutImage(); }
        }

        public InterpolationMode InterpolationMode
        {
            get { return m_interpolationmode; }
            set { m_interpolationmode = value; Invalidate(); }
        }

        // A line above the page with the file name, page number and zoom.
        public bool DisplayHeader
        {
            get { return m_displayheader; }
            set { m_displayheader = value; LayoutImage(); }
        }

        public BandingEnums BandingMode
        {
            get { return m_bandingmode; }
            set
            {
                m_bandingmode = value;
                // Switching modes drops any band in progress, and every mode but select drops the
                // selection.
                m_bandactive = false;
                m_band = Rectangle.Empty;
                if (value != BandingEnums.SelectAnnotation) m_selected = null;
                Invalidate();
            }
        }

        public List<Annotation> Annotations
        {
            get { return m_annotations; }
        }

        public bool DisplayAnnotations
        {
            get { return m_displayannotations; }
            set
            {
                m_displayannotations = value;
                // Hidden annotations cannot be hit, so the selection goes too.
                if (!value) m_selected = null;
                Invalidate();
            }
        }

        // A right click on an annotation in select mode offers Edit and Delete.
        public bool AnnotationContextMenu { get; set; } = true;
        public AnnotationEnum NewAnnotationMode { get; set; } = AnnotationEnum.Default;
        // Make every annotation see-through, not only those marked Highlight.
        public bool HighlightAnnotations { get; set; }
        /// <summary>
        /// Clamped to 0..255 when drawn; 255 is opaque.
        /// </summary>
        public int HighlightAlpha { get; set; } = 100;
        // Colours and font given to new annotations.
        public Color NoteBackColor { get; set; } = Color.Yellow;
        public Color NoteForeColor { get; set; } = Color.Black;
        public string FontName { get; set; } = "Arial";
        public int FontSize { get; set; } = 20;
        #endregion

        #region Open and close
        public bool OpenImage(string filename, ref string strerrmsg)
        {
            // The old image is closed before reading. On failure the control is left empty and
            // strerrmsg holds the exception text; on success strerrmsg is untouched.
            CloseImage();
            try
            {
                // Read into memory so that the file stays free to be replaced (rescans).
                return Load(new MemoryStream(File.ReadAllBytes(filename)), filename);
            }
            catch (Exception ex)
            {
                strerrmsg = ex.Message;
                return false;
            }
        }

        // False when the stream holds no image that can be read.
        public bool LoadBitmapFromStream(Stream stream)
        {
            CloseImage();
            // The stream is read from its current position into a copy the control owns, and the
            // caller keeps its own stream. Only ArgumentException, which Image.FromStream raises
            // for data it cannot decode, becomes false; other errors propagate.
            MemoryStream ms = new MemoryStream();
            stream.CopyTo(ms);
            ms.Position = 0;
            try
            {
                return Load(ms, "");
            }
            catch (ArgumentException)
            {
                return false;
            }
        }

        private bool Load(MemoryStream ms, string filename)
        {
            // On failure the copy is released here, since nothing else holds it; on success it is
            // kept in m_stream.
            try
            {
                m_image = Image.FromStream(ms);
            }
            catch
            {
                ms.Dispose();
                throw;
            }
            m_stream = ms;
            m_filename = filename;
            CountPages();
            LayoutImage();
            return true;
        }

        public void CloseImage()
        {
            // An open text edit is dropped without saving. Annotations stay in their list; only
            // the image, its stream, the page state and the selection are reset.
            if (m_editor != null) EndEdit(false);
            if (m_image != null) m_image.Dispose();
            if (m_stream != null) m_stream.Dispose();
            m_image = null;
            m_stream = null;
            m_filename = "";
            m_pageidx = 0;
            m_pagescount = 0;
            m_selected = null;
            LayoutImage();
        }

        public void RefreshImage()
        {
            LayoutImage();
        }

        private bool HasPages()
        {
            // Images without a page dimension have a single frame and no frame to select.
            return Array.IndexOf(m_image.FrameDimensionsList, FrameDimension.Page.Guid) >= 0;
        }

        private void CountPages()
        {
            // Without MultiPage a multi-page TIFF counts as one page, but the first frame is
            // always selected again.
            m_pagescount = m_multipage && HasPages() ? m_image.GetFrameCount(FrameDimension.Page) : 1;
            m_pageidx = 0;
            if (HasPages())
                m_image.SelectActiveFrame(FrameDimension.Page, 0);
        }
        #endregion

        #region Zoom and rotation
        public void ZoomBy(float factor)
        {
            if (factor <= 0 || m_image == null) return;
            // Keep the point at the middle of the view in the middle.
            Rectangle area = ClientRectangle;
            Size before = AutoScrollMinSize;
            // cx and cy are the fractions of the content width and height at the centre of the
            // view; AutoScrollPosition is negative when scrolled, hence the subtraction. Example:
            // a view 400 wide, scrolled 100, with content 800 gives cx = 300/800 = 0.375; at
            // factor 2 the content is 1600, and the new scroll is 0.375*1600 - 200 = 400. Max(1,
            // ...) prevents a division by zero.
            float cx = (area.Width / 2f - AutoScrollPosition.X) / Math.Max(1, before.Width);
            float cy = (area.Height / 2f - AutoScrollPosition.Y) / Math.Max(1, before.Height);
            // A manual zoom ends any fit mode, or LayoutImage would recompute the zoom.
            m_fit = FitModes.None;
            m_zoom *= factor;
            LayoutImage();
            AutoScrollPosition = new Point((int)(cx * AutoScrollMinSize.Width - area.Width / 2f), (int)(cy * AutoScrollMinSize.Height - area.Height / 2f));
        }

        public void FitToWidth()
        {
            m_fit = FitModes.Width;
            LayoutImage();
        }

        public void ActualSize()
        {
            m_fit = FitModes.None;
            m_zoom = 1f;
            LayoutImage();
        }

        public void Rotate(bool clockwise)
        {
            // Counter-clockwise adds three quarter turns: turning 0 back gives 3, and turning 3 on
            // gives 0.
            m_rotation = (RotationEnums)(((int)m_rotation + (clockwise ? 1 : 3)) & 3);
            LayoutImage();
        }

        private int HeaderHeight()
        {
            // One line of the control's font plus four pixels of padding. No header space is
            // reserved without an image.
            return m_displayheader && m_image != null ? Font.Height + 4 : 0;
        }

        private Size RotatedSize()
        {
            // Odd quarter turns swap width and height.
            return ((int)m_rotation & 1) == 0 ? new Size(ImageWidth, ImageHeight) : new Size(ImageHeight, ImageWidth);
        }

        // Works out the zoom of the fit modes and the scroll range, then repaints.
        private void LayoutImage()
        {
            if (IsDisposed) return;
            if (m_image == null)
            {
                AutoScrollMinSize = Size.Empty;
                Invalidate();
                return;
            }
            Size size = RotatedSize();
            // A zero client size, as when minimised, keeps the previous zoom instead of setting a
            // zero zoom.
            int w = ClientSize.Width, h = ClientSize.Height - HeaderHeight();
            if (w > 0 && h > 0)
            {
                if (m_fit == FitModes.Page)
                    m_zoom = Math.Min((float)w / size.Width, (float)h / size.Height);
                else if (m_fit == FitModes.Width)
                {
                    m_zoom = (float)w / size.Width;
                    // A page taller than the view at full width brings a vertical scroll bar, so
                    // the bar's width is taken off. Example: a 500x400 view and a 1000x2000 page
                    // give zoom 0.5 and height 1000 > 400, so the zoom becomes (500 - bar)/1000.
                    if (size.Height * m_zoom > h)
                        m_zoom = (float)(w - SystemInformation.VerticalScrollBarWidth) / size.Width;
                }
            }
            AutoScrollMinSize = new Size((int)(size.Width * m_zoom), (int)(size.Height * m_zoom) + HeaderHeight());
            Invalidate();
        }

        // Page pixels to client pixels: turn, scale, then scroll (centred when smaller).
        private Matrix ImageToClient()
        {
            Matrix m = new Matrix();
            int r = (int)m_rotation & 3;
            m.Rotate(90 * r, MatrixOrder.Append);
            // A GDI+ rotation of 90 degrees maps (x, y) to (-y, x), which pushes the page left of
            // the origin. Each translate moves the corner of the turned page back to (0, 0), for
            // example by ImageHeight in x for one quarter turn.
            if (r == 1) m.Translate(ImageHeight, 0, MatrixOrder.Append);
            else if (r == 2) m.Translate(ImageWidth, ImageHeight, MatrixOrder.Append);
            else if (r == 3) m.Translate(0, ImageWidth, MatrixOrder.Append);
            m.Scale(m_zoom, m_zoom, MatrixOrder.Append);
            PointF origin = ViewOrigin();
            m.Translate(origin.X, origin.Y, MatrixOrder.Append);
            return m;
        }

        // Where the top left corner of the turned page lies in the view.
        private PointF ViewOrigin()
        {
            Size size = RotatedSize();
            // A page smaller than the view is centred: a view 600 wide and a page 400 wide after
            // zoom give x = (600 - 400)/2 = 100. A larger page starts at 0 and scrolls.
            float x = Math.Max(0, (ClientSize.Width - size.Width * m_zoom) / 2);
            float y = Math.Max(0, (ClientSize.Height - HeaderHeight() - size.Height * m_zoom) / 2);
            return new PointF(AutoScrollPosition.X + x, AutoScrollPosition.Y + HeaderHeight() + y);
        }

        private Point[] ToImage(params Point[] points)
        {
            using (Matrix m = ImageToClient())
            {
                // Inverting the page-to-client matrix turns client points into stored page pixels.
                // The array passed in is changed in place and then returned.
                m.Invert();
                m.TransformPoints(points);
            }
            return points;
        }

        private Rectangle ToImage(Rectangle band)
        {
            Point[] p = ToImage(band.Location, new Point(band.Right, band.Bottom));
            return Rectangle.FromLTRB(Math.Min(p[0].X, p[1].X), Math.Min(p[0].Y, p[1].Y), Math.Max(p[0].X, p[1].X), Math.Max(p[0].Y, p[1].Y));
        }

        // Zooms so that the band fills the view, with its top left corner at the top left.
        private void ZoomToBand(Rectangle band)
        {
            // Example: an 800x600 view with no header and a 200x100 band give min(4, 6) = 4.
            // OnMouseUp only passes bands at least 4 pixels each way, so neither division is by
            // zero.
            float factor = Math.Min((float)ClientSize.Width / band.Width, (float)(ClientSize.Height - HeaderHeight()) / band.Height);
            PointF origin = ViewOrigin();
            // The band's offset from the page origin, scaled by the factor, becomes the new scroll
            // position.
            float left = band.X - origin.X, top = band.Y - origin.Y;
            m_fit = FitModes.None;
            m_zoom *= factor;
            LayoutImage();
            AutoScrollPosition = new Point((int)(left * factor), (int)(top * factor) + HeaderHeight());
            if (ZoomRegionDrawn != null) ZoomRegionDrawn();
        }
        #endregion

        #region Painting
        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            LayoutImage();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            if (m_image == null) return;
            Graphics g = e.Graphics;
            if (m_displayheader)
            {
                // Without MultiPage the caller loads its document one page at a time: the image's own count is no page number.
                string header = string.Format(m_multipage ? "{0}  Page {1} of {2}  {3}%" : "{0}  {3}%", Path.GetFileName(m_filename), m_pageidx + 1, m_pagescount, (int)Math.Round(m_zoom * 100));
                // The header is drawn at the scrolled origin, so it scrolls away with the page.
                using (Brush b = new SolidBrush(ForeColor))
                    g.DrawString(header, Font, b, AutoScrollPosition.X + 2, AutoScrollPosition.Y + 2);
            }
            GraphicsState state = g.Save();
            g.InterpolationMode = m_interpolationmode;
            // Drawing the image at its stored size under this transform turns, scales and places
            // it. Annotations drawn after it share the transform, so they follow the page.
            using (Matrix m = ImageToClient())
                g.Transform = m;
            g.DrawImage(m_image, 0, 0, ImageWidth, ImageHeight);
            if (m_displayannotations)
            {
                foreach (Annotation annot in m_annotations)
                    DrawAnnotation(g, annot);
            }
            // The band is in client pixels, so it is drawn after the page transform is undone.
            g.Restore(state);
            if (!m_band.IsEmpty)
            {
                using (Pen pen = new Pen(Color.Red))
                {
                    pen.DashStyle = DashStyle.Dash;
                    g.DrawRectangle(pen, m_band);
                }
            }
        }

        private void DrawAnnotation(Graphics g, Annotation annot)
        {
            Rectangle r = annot.Bounds;
            // Example: HighlightAlpha 300 is clamped to 255 and -5 to 0.
            int alpha = annot.Highlight || HighlightAnnotations ? Math.Max(0, Math.Min(255, HighlightAlpha)) : 255;
            if (annot.Type != (int)AnnotationEnum.Bookmark)
            {
                using (Brush b = new SolidBrush(Color.FromArgb(alpha, annot.BackColor)))
                    g.FillRectangle(b, r);
            }
            // The pen width is divided by the zoom so that, after scaling, the frame is 1 pixel
            // wide on screen, or 3 for the selection.
            using (Pen pen = new Pen(annot == m_selected ? Color.Red : annot.ForeColor, (annot == m_selected ? 3 : 1) / m_zoom))
                g.DrawRectangle(pen, r);
            // The annotation under the edit box gets no text drawn, so the box's own text is not
            // overlaid.
            if (!string.IsNullOrEmpty(annot.Text) && annot != EditedAnnotation())
            {
                // A null font name, or a size of zero or less, falls back to the control's
                // defaults.
                using (Font font = new Font(annot.FontName ?? FontName, annot.FontSize > 0 ? annot.FontSize : FontSize))
                using (Brush b = new SolidBrush(annot.ForeColor))
                    g.DrawString(annot.Text, font, b, r);
            }
        }
        #endregion

        #region Mouse and keys
        private Annotation HitTest(Point imagepoint)
        {
            // Only in select mode, with annotations shown, can anything be hit, so in create mode
            // every left press starts a band.
            if (!m_displayannotations || m_bandingmode != BandingEnums.SelectAnnotation) return null;
            // The last drawn lies on top.
            for (int i = m_annotations.Count - 1; i >= 0; i--)
            {
                if (m_annotations[i].Bounds.Contains(imagepoint))
                    return m_annotations[i];
            }
            return null;
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            base.OnMouseDown(e);
            // A press anywhere first commits an open text edit.
            if (m_editor != null) EndEdit(true);
            Focus();
            if (m_image == null || m_bandingmode == BandingEnums.None) return;
            Point p = ToImage(e.Location)[0];
            Annotation hit = HitTest(p);
            // In select mode every press replaces the selection, so a press on empty page area
            // deselects.
            if (m_bandingmode == BandingEnums.SelectAnnotation)
            {
                m_selected = hit;
                Invalidate();
            }
            if (e.Button == MouseButtons.Right)
            {
                if (hit != null && AnnotationContextMenu)
                    m_menu.Show(this, e.Location);
                return;
            }
            if (e.Button != MouseButtons.Left) return;
            if (hit != null)
            {
                m_moving = true;
                m_moved = false;
                // Moves are tracked in page pixels so they work under any zoom and rotation.
                m_dragfrom = p;
            }
            else
            {
                m_bandactive = true;
                m_bandstart = e.Location;
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            if (m_moving)
            {
                Point p = ToImage(e.Location)[0];
                // Example: at zoom 2 without rotation, a 10-pixel mouse move shifts the annotation
                // 5 page pixels.
                m_selected.Left += p.X - m_dragfrom.X;
                m_selected.Top += p.Y - m_dragfrom.Y;
                m_moved |= p != m_dragfrom;
                m_dragfrom = p;
                Invalidate();
            }
            else if (m_bandactive)
            {
                m_band = Rectangle.FromLTRB(Math.Min(m_bandstart.X, e.X), Math.Min(m_bandstart.Y, e.Y), Math.Max(m_bandstart.X, e.X), Math.Max(m_bandstart.Y, e.Y));
                Invalidate();
            }
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            base.OnMouseUp(e);
            if (m_moving)
            {
                m_moving = false;
                if (m_moved) RaiseEdited(m_selected);
                return;
            }
            if (!m_bandactive) return;
            m_bandactive = false;
            Rectangle band = m_band;
            m_band = Rectangle.Empty;
            Invalidate();
            // A click or a small slip of the mouse is no band.
            if (band.Width < 4 || band.Height < 4) return;
            if (m_bandingmode == BandingEnums.CreateAnnotation)
                CreateAnnotation(ToImage(band));
            else
                ZoomToBand(band);
        }

        protected override void OnMouseDoubleClick(MouseEventArgs e)
        {
            base.OnMouseDoubleClick(e);
            if (m_selected != null) BeginEdit();
        }

        protected override void OnKeyDown(KeyEventArgs e)
        {
            base.OnKeyDown(e);
            if (e.KeyCode == Keys.Delete && m_selected != null) DeleteSelected();
        }
        #endregion

        #region Annotations
        private void CreateAnnotation(Rectangle r)
        {
            // The annotation is clipped to the page, so a band wholly outside it adds nothing.
            // Example: on a page 1000 wide, a band at X 900 and 200 wide becomes 100 wide.
            r.Intersect(new Rectangle(0, 0, ImageWidth, ImageHeight));
            if (r.Width <= 0 || r.Height <= 0) return;
            DateTime now = DateTime.Now;
            Annotation annot = new Annotation();
            annot.Left = r.Left;
            annot.Top = r.Top;
            annot.Width = r.Width;
            annot.Height = r.Height;
            annot.Type = (int)NewAnnotationMode;
            annot.BackColor = NoteBackColor;
            annot.ForeColor = NoteForeColor;
            annot.FontName = FontName;
            annot.FontSize = FontSize;
            annot.Highlight = HighlightAnnotations;
            // Name is the count plus one, so with 3 annotations the new one is named "4". The date
            // and time use the current culture's formats.
            annot.Name = (m_annotations.Count + 1).ToString();
            annot.Date = now.ToShortDateString();
            annot.Time = now.ToLongTimeString();
            m_annotations.Add(annot);
            Invalidate();
            if (AnnotationCreated != null) AnnotationCreated(annot, m_annotations.Count - 1);
        }

        private void RaiseEdited(Annotation annot)
        {
            Invalidate();
            if (AnnotationEdited != null) AnnotationEdited(annot, m_annotations.IndexOf(annot));
        }

        private void DeleteSelected()
        {
            Annotation annot = m_selected;
            int idx = m_annotations.IndexOf(annot);
            m_selected = null;
            if (idx < 0) return;
            m_annotations.RemoveAt(idx);
            Invalidate();
            if (AnnotationDeleted != null) AnnotationDeleted(annot, idx);
        }

        private Annotation EditedAnnotation()
        {
            // The edit box's Tag holds the annotation being edited.
            return m_editor == null ? null : (Annotation)m_editor.Tag;
        }

        // Edits the selected annotation's text in a box laid over it; a click elsewhere or
        // leaving the box keeps the text, Escape drops it.
        private void BeginEdit()
        {
            if (m_selected == null) return;
            Rectangle r = m_selected.Bounds;
            Point[] p = { r.Location, new Point(r.Right, r.Bottom) };
            using (Matrix m = ImageToClient())
                m.TransformPoints(p);
            m_editor = new TextBox();
            m_editor.Multiline = true;
            m_editor.Tag = m_selected;
            m_editor.Text = m_selected.Text;
            m_editor.Bounds = Rectangle.FromLTRB(Math.Min(p[0].X, p[1].X), Math.Min(p[0].Y, p[1].Y), Math.Max(p[0].X, p[1].X), Math.Max(p[0].Y, p[1].Y));
            // Leaving the box commits, and the null check stops a second end when EndEdit removes
            // the box.
            m_editor.Leave += delegate { if (m_editor != null) EndEdit(true); };
            m_editor.KeyDown += delegate(object sender, KeyEventArgs e) { if (e.KeyCode == Keys.Escape) EndEdit(false); };
            Controls.Add(m_editor);
            m_editor.Focus();
            Invalidate();
        }

        private void EndEdit(bool keep)
        {
            TextBox editor = m_editor;
            // m_editor is cleared before the box is removed, because removing the focused box
            // raises Leave, whose handler then finds nothing to end.
            m_editor = null;
            Annotation annot = (Annotation)editor.Tag;
            Controls.Remove(editor);
            editor.Dispose();
            if (keep && editor.Text != annot.Text)
            {
                annot.Text = editor.Text;
                RaiseEdited(annot);
            }
            Invalidate();
        }
        #endregion

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (m_image != null) m_image.Dispose();
                if (m_stream != null) m_stream.Dispose();
                m_image = null;
                m_stream = null;
                m_menu.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
