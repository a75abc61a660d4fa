/*
 * A WinForms user control hosting a 3D viewer object that draws into this control's window. The
 * constructor hands the viewer the window handle, and the designer section wires paint, resize and
 * mouse events to handlers that forward them to the viewer. The mouse handlers share `_mode` and
 * `_zoomStartPosition`, which decide whether a drag rotates, pans or zooms. `LoadData` must run
 * before a model appears; camera and range values go to and from the viewer as flat numbers passed
 * by `ref` or by value.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ViewerControl3dCli;
using ViewerControl3d.Models;
using System.Drawing;
using System.ComponentModel;

namespace ViewerControl3d
{
    /// <summary>
    /// The viewerControl with 3D viewer inside
    /// </summary>
    public class ViewerControl3d : UserControl
    {
        /// <summary>
        /// Managed viewercontrol3dCli object
        /// </summary>
        private CViewerControl3dCli _viewerControl3dCli;
        /// <summary>
        /// The address of the host CAD application, for loading objects
        /// </summary>
        private readonly IntPtr _appPtr;
        /// <summary>
        /// Decides how mouse drags and the wheel are handled; Fit is never kept here, because
        /// `SetMode` turns it into Default at once.
        /// </summary>
        private ViewControl3dModes _mode = ViewControl3dModes.Default;
        /// <summary>
        /// the property that represents a loaded file
        /// </summary>
        public string FileId { get; private set; }
        /// <summary>
        /// the property that represents a coordinate system index
        /// </summary>
        public int CSIndex { get; private set; }
        public ViewerControl3d(IntPtr appIntPtr)
        {
            InitializeComponent();

            this._viewerControl3dCli = new CViewerControl3dCli();
            // Reading `Handle` creates the control's window if it doesn't exist yet, so the viewer
            // is bound to a real window before any other call reaches it.
            this._viewerControl3dCli.Initialize(Handle);
            this._viewerControl3dCli.IsCentered = true;

            // Kept only to be passed to every `LoadData` call on the viewer.
            this._appPtr = appIntPtr;
        }

        /// <summary>
        /// Should objects be positioned at center of Rendering area
        /// </summary>
        public bool IsCentered
        {
            get => _viewerControl3dCli.IsCentered;
            set
            {
                _viewerControl3dCli.IsCentered = value;
                // Renders right away, so the change shows without waiting for the next Paint.
                _viewerControl3dCli.Render();
            }
        }

        /// <summary>
        /// Show/Hide axes
        /// </summary>
        public bool ShowAxes
        {
            get => _viewerControl3dCli.ShowAxes;
            set
            {
                _viewerControl3dCli.ShowAxes = value;
                _viewerControl3dCli.Render();
            }
        }

        public void Viewer3dUserControl_MouseWheel(object sender, MouseEventArgs e)
        {
            // In Zoom mode the wheel does nothing, because zooming then comes from a vertical
            // left-drag in `MouseMove`.
            if (_mode != ViewControl3dModes.Zoom)
            {
                _viewerControl3dCli.Zoom(e.Delta);
            }
        }

        private void Viewer3dUserControl_Resize(object sender, EventArgs e)
        {
            var control = ((Control)sender);
            // This handler is wired only to this control's own Resize event, so the sender's size
            // is this control's size.
            _viewerControl3dCli.Resize(control.Size.Width, control.Size.Height);
        }

        public void Viewer3dUserControl_MouseDown(object sender, MouseEventArgs e)
        {
            if (_mode != ViewControl3dModes.Zoom)
            {
                _viewerControl3dCli.OnMouseDown(e.X, e.Y);
            }
            else
            {
                // Only the Y of the press is kept, because Zoom-mode dragging uses just vertical
                // movement.
                _zoomStartPosition = new Point(0, e.Y);
            }
        }

        public void Viewer3dUserControl_MouseUp(object sender, MouseEventArgs e)
        {
            if (_mode != ViewControl3dModes.Zoom)
            {
                _viewerControl3dCli.OnMouseUp(e.X, e.Y);
            }
            else
            {
                // Releasing the button in Zoom mode puts the reference point back at the origin.
                _zoomStartPosition = new Point(0, 0);
            }
        }
        private Point _zoomStartPosition;
        private const int ZOOM_THRASHOLD_PX = 5;
        private const int ZOOM_FACTOR = 60;

        public void Viewer3dUserControl_MouseMove(object sender, MouseEventArgs e)
        {
            // Every move is forwarded first, in every mode and with or without a button held,
            // before the mode-specific action below.
            _viewerControl3dCli.OnMouseMove(e.X, e.Y);
            switch (_mode)
            {
                case ViewControl3dModes.Default:
                    {
                        // Default mode maps left drag to rotate and right drag to pan; the other
                        // buttons do nothing here.
                        if (MouseButtons.Left == e.Button)
                        {
                            _viewerControl3dCli.Rotate(e.X, e.Y);
                        }
                        else if (MouseButtons.Right == e.Button)
                        {
                            _viewerControl3dCli.Pan(e.X, e.Y);
                        }
                        break;
                    }
                case ViewControl3dModes.Pan:
                    {
                        if (MouseButtons.Left == e.Button)
                        {
                            _viewerControl3dCli.Pan(e.X, e.Y);
                        }
                        break;
                    }
                case ViewControl3dModes.Rotate:
                    {
                        if (MouseButtons.Left == e.Button)
                        {
                            _viewerControl3dCli.Rotate(e.X, e.Y);
                        }
                        break;
                    }
                case ViewControl3dModes.Zoom:
                    {
                        if (MouseButtons.Left == e.Button)
                        {
                            // Example: the press was at Y=100. A move to 104 gives 4, which is not
                            // over the 5 px threshold, so nothing happens. A move to 107 gives 7,
                            // so it zooms by +60 and 107 becomes the new reference. Dragging up
                            // gives -60 instead. Each step is ±60 however fast the mouse moves.
                            var current_move = e.Y - _zoomStartPosition.Y;
                            if (current_move != 0 && Math.Abs(current_move) > ZOOM_THRASHOLD_PX)
                            {
                                var sign = Math.Sign(current_move);
                                _viewerControl3dCli.Zoom(sign * ZOOM_FACTOR);
                                // Moving the reference to the current Y makes the zoom step by
                                // step: each further step needs more than 5 px of movement from
                                // this point.
                                _zoomStartPosition.Y = e.Y;
                            }
                        }
                        break;
                    }
                default: break;
            }
        }

        private void Viewer3dUserControl_Paint(object sender, PaintEventArgs e) => _viewerControl3dCli.Render();

        /// <summary>
        /// A double-click resets the zoom in every mode, Zoom mode included.
        /// </summary>
        private void Viewer3dUserControl_MouseDoubleClick(object sender, MouseEventArgs e) => _viewerControl3dCli.ResetCameraZoom();

        public event EventHandler VisualDataLoaded;

        public void LoadData(string seFileId, int csIndex = 1, Dictionary<string, int[]> exceptFaceIDs = null)
        {
            // These are stored before the viewer loads, so they already hold the requested file
            // and index while the load runs.
            FileId = seFileId;
            CSIndex = csIndex;
            // A null exception map becomes an empty dictionary, so the viewer never receives null.
            _viewerControl3dCli.LoadData(_appPtr, seFileId, csIndex, exceptFaceIDs ?? new Dictionary<string, int[]>());

            // Handlers run after loading but before the zoom reset and render below, so any camera
            // change they make is followed by `ResetCameraZoom`.
            VisualDataLoaded?.Invoke(this, new EventArgs());

            _viewerControl3dCli.ResetCameraZoom();
            _viewerControl3dCli.Render();
        }
        /// <summary>
        /// Get current camera position
        /// </summary>
        /// <returns>Current camera position</returns>
        public CameraPosition GetCameraPosition()
        {
            // The viewer writes 14 values straight into the fields of this new object by `ref`:
            // eye, target and up vectors, frame and clip sizes, and the frame scale.
            var result = new CameraPosition();
            _viewerControl3dCli.GetCameraPosition(
                ref result.eyePosX,
                ref result.eyePosY,
                ref result.eyePosZ,
                ref result.targetX,
                ref result.targetY,
                ref result.targetZ,
                ref result.upX,
                ref result.upY,
                ref result.upZ,
                ref result.frameX,
                ref result.frameY,
                ref result.clipX,
                ref result.clipY,
                ref result.framescale);
            return result;
        }

        /// <summary>
        /// Set camera position
        /// </summary>
        /// <param name="arg">Camera position</param>
        public void SetCameraPosition(CameraPosition arg)
        {
            // Unlike the `IsCentered`, `ShowAxes` and `BoundingBox` setters, this does not call
            // `Render`; the new camera shows on the next paint or render.
            _viewerControl3dCli.SetCameraPosition(
                arg.eyePosX,
                arg.eyePosY,
                arg.eyePosZ,
                arg.targetX,
                arg.targetY,
                arg.targetZ,
                arg.upX,
                arg.upY,
                arg.upZ,
                arg.frameX,
                arg.frameY,
                arg.clipX,
                arg.clipY,
                arg.framescale
                );
        }

        public BoundingBox BoundingBox
        {
            get
            {
                var bbox = new BoundingBox();
                // The viewer fills the six extents in place through `ref` on the new box's fields.
                this._viewerControl3dCli.GetRange(ref bbox.MinX, ref bbox.MinY, ref bbox.MinZ, ref bbox.MaxX, ref bbox.MaxY, ref bbox.MaxZ);
                return bbox;
            }
            set
            {
                // The range is set and then rendered at once, so the new extents show immediately.
                this._viewerControl3dCli.SetRange(value.MinX, value.MinY, value.MinZ, value.MaxX, value.MaxY, value.MaxZ);
                this._viewerControl3dCli.Render();
            }
        }

        public void SaveImage(string fileName, string mode, float fRx, float fRy, float fRz, float fZoom)
        {
            // Size and dock style are saved so they can be restored after the fixed-size capture.
            var curSize = this.Size;
            var curDockStyle = this.Dock;
            // Undocking first keeps the layout from overriding the size set on the next line while
            // the image is saved.
            this.Dock = DockStyle.None;
            // Setting the size raises Resize, which passes 480×480 to the viewer before it saves
            // the image.
            this.Size = new Size(480, 480);
            this._viewerControl3dCli.SaveImage(fileName, mode, fRx, fRy, fRz, fZoom);
            this.Size = curSize;
            // Size is restored before docking, so a docked control gets its layout back from the
            // parent. `Refresh` then repaints with the restored size.
            this.Dock = curDockStyle;
            this.Refresh();
        }

        public void SetBackgroundColor(Color color)
        {
            // Each 0–255 channel is scaled to 0–1, so R=255 gives 1.0 and R=128 gives about 0.502.
            // Alpha is ignored, and no render is triggered.
            _viewerControl3dCli.SetBackgroundColor(color.R / 255.0f, color.G / 255.0f, color.B / 255.0f);
        }

        public void SetMode(ViewControl3dModes mode)
        {
            _mode = mode;

            // Fit is a one-time action: it resets the zoom and then behaves as Default from here
            // on.
            if (_mode == ViewControl3dModes.Fit)
            {
                this._viewerControl3dCli.ResetCameraZoom();

                //after On display scaling to object size changing cursor to default one
                _mode = ViewControl3dModes.Default;
            }

            // The cursor shows the active mode; Default and Fit (now Default) both get the normal
            // arrow.
            switch (_mode)
            {
                case ViewControl3dModes.Pan:
                    this.Cursor = Cursors.SizeAll;
                    break;

                case ViewControl3dModes.Rotate:
                    this.Cursor = Cursors.NoMove2D;
                    break;

                case ViewControl3dModes.Zoom:
                    this.Cursor = Cursors.NoMoveVert;
                    break;

                default:
                    this.Cursor = Cursors.Default;
                    break;
            }
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // `components` stays null unless the designer adds components, so usually only the
            // base class cleanup runs.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // 
            // Viewer3dUserControl
            // 
            this.Name = "Viewer3dUserControl";
            this.Paint += new System.Windows.Forms.PaintEventHandler(this.Viewer3dUserControl_Paint);
            this.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.Viewer3dUserControl_MouseDoubleClick);
            this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.Viewer3dUserControl_MouseDown);
            this.MouseMove += new System.Windows.Forms.MouseEventHandler(this.Viewer3dUserControl_MouseMove);
            this.MouseUp += new System.Windows.Forms.MouseEventHandler(this.Viewer3dUserControl_MouseUp);
            this.MouseWheel += new System.Windows.Forms.MouseEventHandler(this.Viewer3dUserControl_MouseWheel);
            this.Resize += new System.EventHandler(this.Viewer3dUserControl_Resize);
            this.ResumeLayout(false);
        }
        #endregion
    }
}
