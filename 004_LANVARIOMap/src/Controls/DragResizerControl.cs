/*
 * Lets a user control be moved or resized with the mouse at run time, with
 * ResizableControlDesigner attached for design time. While no drag is active, OnMouseMove
 * hit-tests the pointer against a band ResizableBorderWidth pixels wide along each edge, records
 * which edges would move in ResizeEW and ResizeNS and sets the matching cursor. OnMouseDown
 * freezes that choice by setting drag and noting the screen position, and OnMouseUp applies the
 * whole movement in one step, either resizing along the chosen edges or moving the control. The
 * designer toggles the same drag flag during design-time drags.
 */
using System.Drawing;
using System.Windows.Forms.Design;


namespace LANVARIO.Map.Controls
{
    /// <summary>
    /// an extended UserControl which allows the user control to be resized
    /// must be used in conjuction with the appropriate Designer
    /// </summary>
    [System.ComponentModel.Designer(typeof(ResizableControlDesigner))]
    public class DragResizerControl : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Width in pixels of the band, measured inward from each client edge, that starts a resize
        /// instead of a move.
        /// </summary>
        public int ResizableBorderWidth = 4;
        protected System.Drawing.Point mouseDragInitialPosition;
        /// <summary>
        /// While true, OnMouseMove stops updating direction and cursor, so the choice made before
        /// the button went down is kept.
        /// </summary>
        public bool drag;
        /// <summary>
        /// Direction codes: -1 means the top (NS) or left (EW) edge, 1 the bottom or right edge, 0
        /// no resize on that axis.
        /// </summary>
        public int ResizeNS;
        public int ResizeEW;
        private System.ComponentModel.IContainer components = null;

        protected override void OnMouseDown(System.Windows.Forms.MouseEventArgs e)
        {
            // Screen coordinates are stored so the delta at mouse-up does not shift when the
            // control itself moves.
            mouseDragInitialPosition = System.Windows.Forms.Control.MousePosition;
            drag = true;
            base.OnMouseDown(e);
        }

        protected override void OnMouseUp(System.Windows.Forms.MouseEventArgs e)
        {
          // Example: grabbing the left edge (ResizeEW = -1) and releasing 10 pixels further left
          // gives a delta of -10, so Width grows by 10 and Left moves by -10, keeping the right
          // edge fixed; with ResizeEW = 1 only Width changes.
          if (ResizeNS != 0 || ResizeEW != 0)
          {
              Height += ResizeNS * (System.Windows.Forms.Control.MousePosition.Y - mouseDragInitialPosition.Y);
              if (ResizeNS < 0)
              {
                  Top += System.Windows.Forms.Control.MousePosition.Y - mouseDragInitialPosition.Y;
              }
              Width += ResizeEW * (System.Windows.Forms.Control.MousePosition.X - mouseDragInitialPosition.X);
              if (ResizeEW < 0)
              {
                  Left += System.Windows.Forms.Control.MousePosition.X - mouseDragInitialPosition.X;
              }
              // Directions are reset after use; the next OnMouseMove with drag cleared computes
              // them again.
              ResizeNS = 0;
              ResizeEW = 0;
            }
          else
            {
              // With no edge chosen the whole control follows the mouse by the same screen delta.
              Top += System.Windows.Forms.Control.MousePosition.Y - mouseDragInitialPosition.Y;
              Left += System.Windows.Forms.Control.MousePosition.X - mouseDragInitialPosition.X;
          }
            Cursor = System.Windows.Forms.Cursors.Default;
            drag = false;
            base.OnMouseUp(e);
        }


        protected override void OnMouseMove(System.Windows.Forms.MouseEventArgs e)
        {
            if (!drag)
            {
                // Hit-testing converts the current screen position to client coordinates instead
                // of using e.Location.
                Point p = PointToClient(System.Windows.Forms.Control.MousePosition);
                if (p.X < ResizableBorderWidth)
                {
                    ResizeEW = -1;
                    ResizeNS = 0;
                    Cursor = System.Windows.Forms.Cursors.SizeWE;
                    // Corners combine both axes: top-left and bottom-right show SizeNWSE,
                    // bottom-left and top-right show SizeNESW.
                    if (p.Y < ResizableBorderWidth)
                  {
                      ResizeNS = -1;
                      Cursor = System.Windows.Forms.Cursors.SizeNWSE;
                  }
                    else if (p.Y > Height - ResizableBorderWidth)
                    {
                        ResizeNS = 1;
                        Cursor = System.Windows.Forms.Cursors.SizeNESW;
                    }
                }
                else if (p.X > Width - ResizableBorderWidth)
                {
                    ResizeEW = 1;
                    ResizeNS = 0;
                    Cursor = System.Windows.Forms.Cursors.SizeWE;
                    if (p.Y < ResizableBorderWidth)
                    {
                        ResizeNS = -1;
                        Cursor = System.Windows.Forms.Cursors.SizeNESW;
                    }
                    else if (p.Y > Height - ResizableBorderWidth)
                    {
                        ResizeNS = 1;
                        Cursor = System.Windows.Forms.Cursors.SizeNWSE;
                    }
                }
                else
                {
                    // Away from the side bands only the top and bottom bands resize; the rest of
                    // the control shows SizeAll and moves as a whole.
                    ResizeEW = 0;
                    ResizeNS = 0;
                    Cursor = System.Windows.Forms.Cursors.SizeAll;
                    if(p.Y < ResizableBorderWidth)
                    {
                        ResizeNS = -1;
                        Cursor = System.Windows.Forms.Cursors.SizeNS;
                    }
                    else if (p.Y > Height - ResizableBorderWidth)
                    {
                        ResizeNS = 1;
                        Cursor = System.Windows.Forms.Cursors.SizeNS;
                    }
                }
            }
            base.OnMouseMove(e);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }


    /// <summary>
    /// a Designer so that a UserControl which inherits from DragResizerControl can be resized
    /// in the designer panel
    /// </summary>
    internal class ResizableControlDesigner : ControlDesigner
    {
        protected DragResizerControl thisControl;
        protected override void OnMouseDragMove(int x, int y)
        {
            // The cast requires the designed component to be a DragResizerControl, which the
            // Designer attribute on that class provides for it and its subclasses.
            thisControl = (DragResizerControl)Control;
            thisControl.drag = true;
            base.OnMouseDragMove(x, y);
        }
       protected override void OnMouseLeave()
        {
            // Clearing drag when the pointer leaves lets OnMouseMove resume edge detection.
            thisControl = (DragResizerControl)Control;
            thisControl.drag = false;
            base.OnMouseLeave();
        }
    }
}
