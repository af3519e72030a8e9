/*
 * Wires a control either as a drag source or as a drop target, depending on which constructor
 * runs, by subscribing to its mouse and drag events. On the source side, MouseDown sets dragBox,
 * MouseMove starts DoDragDrop once the left button leaves that box, and GiveFeedback reports each
 * effect and picks the cursor. On the target side, each DragEnter, DragOver and DragDrop event
 * becomes a DropTargetNotifyInfo whose Effect the target sets and which is then written back to
 * the event.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Infragistics.Win;

namespace DbScanner.Helpers
{
    /// <summary>
    /// Joins a drag source or a drop target to its control: a left-button drag of the source's
    /// items starts DoDragDrop with the data the source supplies; a drop target is told of each
    /// DragOver and DragDrop and sets the effect.
    /// </summary>
    public class DragDropManager
    {
        public interface IDragSource
        {
            UltraControlBase Control { get; }
            Cursor DragMoveCursor { get; }
            Cursor DragCopyCursor { get; }
            Type HitTestElementType { get; }
            void OnDragOperationStarting(DragOperationStartingInfo info);
            void OnDragOperationContinuing(DragOperationContinuingInfo info);
            void OnDragOperationCompleting(DragOperationCompletingInfo info);
        }

        public interface IDropTarget
        {
            Control Control { get; }
            void OnDropTargetNotify(DropTargetNotifyInfo info);
        }

        public enum DropTargetNotification { DragEnter, DragOver, DragLeave, DragDrop }

        public class DragOperationStartingInfo
        {
            public object Data;
            public UIElement[] DragImageElements;
        }

        public class DragOperationContinuingInfo
        {
            public DragDropEffects Effect;
        }

        public class DragOperationCompletingInfo
        {
            public DragDropEffects Effect;
        }

        public class DropTargetNotifyInfo
        {
            public DropTargetNotification DropTargetNotification;
            public IDataObject Data;
            public Point Point;
            public bool IsControlKeyPressed;
            public DragDropEffects Effect;
        }

        /// <summary>
        /// Only one of source and target is set, depending on the constructor used; the other stays
        /// null.
        /// </summary>
        private readonly IDragSource source;
        private readonly IDropTarget target;
        /// <summary>
        /// The drag threshold area around the left-button press point; Rectangle.Empty means no
        /// drag is pending.
        /// </summary>
        private Rectangle dragBox = Rectangle.Empty;

        public DragDropManager(IDragSource source)
        {
            this.source = source;
            source.Control.MouseDown += delegate (object s, MouseEventArgs e)
            {
                // The box has the system drag size and is centred on the press: with a DragSize of
                // 4x4 and a press at (100,50) it is (98,48,4,4), so a move to x=102 starts a drag.
                Size size = SystemInformation.DragSize;
                dragBox = e.Button == MouseButtons.Left
                    ? new Rectangle(e.X - size.Width / 2, e.Y - size.Height / 2, size.Width, size.Height)
                    : Rectangle.Empty;
            };
            source.Control.MouseUp += delegate { dragBox = Rectangle.Empty; };
            source.Control.MouseMove += OnSourceMouseMove;
            source.Control.GiveFeedback += delegate (object s, GiveFeedbackEventArgs e)
            {
                DragOperationContinuingInfo info = new DragOperationContinuingInfo();
                info.Effect = e.Effect;
                source.OnDragOperationContinuing(info);
                // A Copy effect picks the copy cursor and any other effect picks the move cursor;
                // the default cursors stay when that cursor is null or the effect is None.
                Cursor cursor = e.Effect == DragDropEffects.Copy ? source.DragCopyCursor : source.DragMoveCursor;
                if (cursor != null && e.Effect != DragDropEffects.None)
                {
                    e.UseDefaultCursors = false;
                    Cursor.Current = cursor;
                }
            };
        }

        public DragDropManager(IDropTarget target)
        {
            this.target = target;
            Control control = target.Control;
            control.AllowDrop = true;
            control.DragEnter += delegate (object s, DragEventArgs e) { Notify(DropTargetNotification.DragEnter, e); };
            control.DragOver += delegate (object s, DragEventArgs e) { Notify(DropTargetNotification.DragOver, e); };
            control.DragDrop += delegate (object s, DragEventArgs e) { Notify(DropTargetNotification.DragDrop, e); };
        }

        private void OnSourceMouseMove(object sender, MouseEventArgs e)
        {
            if (e.Button != MouseButtons.Left || dragBox == Rectangle.Empty || dragBox.Contains(e.X, e.Y))
                return;
            // Clearing the box first means one press starts at most one drag, even if the source
            // then supplies no data.
            dragBox = Rectangle.Empty;
            DragOperationStartingInfo start = new DragOperationStartingInfo();
            source.OnDragOperationStarting(start);
            if (start.Data == null)
                return;
            // DoDragDrop returns only when the drop or cancel ends, and its resulting effect is
            // handed to the source.
            DragDropEffects effect = source.Control.DoDragDrop(new DataObject(start.Data), DragDropEffects.Move | DragDropEffects.Copy);
            DragOperationCompletingInfo done = new DragOperationCompletingInfo();
            done.Effect = effect;
            source.OnDragOperationCompleting(done);
        }

        private void Notify(DropTargetNotification notification, DragEventArgs e)
        {
            DropTargetNotifyInfo info = new DropTargetNotifyInfo();
            info.DropTargetNotification = notification;
            info.Data = e.Data;
            info.Point = new Point(e.X, e.Y);
            // Bit 8 of KeyState is the Ctrl key.
            info.IsControlKeyPressed = (e.KeyState & 8) != 0;
            // Only DragEnter starts from the allowed effects; on DragOver and DragDrop the effect
            // is None unless the target sets it.
            info.Effect = notification == DropTargetNotification.DragEnter ? e.AllowedEffect : DragDropEffects.None;
            target.OnDropTargetNotify(info);
            // The target's choice is cut down to what the source allows: Move|Copy against an
            // allowed Copy gives Copy.
            e.Effect = info.Effect & e.AllowedEffect;
        }
    }
}
