/*
 * Caches a Solid Edge drawing view's crop, scale, origin and range so that layout code can test
 * whether the view fits its sheet. It also rescales the view, re-centres it on another cached
 * view, and re-reads its geometry afterwards. The live view and the cached values can drift apart.
 * The Update methods refresh the cache, and ScaleFactorChanged detects scale changes made
 * elsewhere.
 */
using SolidEdge.Draft.Interop;
using System;
using System.Collections.Generic;
using System.Windows;
namespace GardeFen.DesignConfigAddin {
    partial class SolidEdgeActions {
        internal partial class CachedDrawingView {
            #region Public Constructors

            public CachedDrawingView(DrawingView view) {
                Name = view[Type.Missing];
                ModelLink = view.ModelLink?.FileName;
                this.view = view;

                sheet = view.Parent;
                CropRight = view.CropRight;
                CropLeft = view.CropLeft;
                CropTop = view.CropTop;
                CropBottom = view.CropBottom;
                ScaleFactor = view.ScaleFactor;
                LockedView = view.LockView;

                UpdateViewOrigin();

                var x = ViewOrigin.X;
                var y = ViewOrigin.Y;

                // Crop values are measured from the origin on each side, so the extent is their
                // sum. For example, CropLeft 0.05 and CropRight 0.07 give a Width of 0.12.
                Width = Math.Round(CropRight + CropLeft, 6);
                Height = Math.Round(CropTop + CropBottom, 6);

                UpRightCorner = new Point(Round(x + CropRight), Round(y + CropTop));
                UpLeftCorner = new Point(Round(x - CropLeft), Round(y + CropTop));
                DnRightCorner = new Point(Round(x + CropRight), Round(y - CropBottom));
                DnLeftCorner = new Point(Round(x - CropLeft), Round(y - CropBottom));

                UpdateViewRange();

                // The full sheet spans from (0,0) to the sheet's width and height. InfSheetRange
                // starts at the same size and is then shrunk by 0.0006 on every side, so a view
                // touching the sheet edge counts as overflowing.
                SheetRange = new Rect(new Point(0, 0), new Point(sheet.SheetSetup.SheetWidth, sheet.SheetSetup.SheetHeight));
                InfSheetRange = new Rect(SheetRange.Size);
                InfSheetRange.Inflate(-0.0006, -0.0006);
                // On A4 portrait sheets the lowest fifth of the inner area is cut off. For
                // example, an inner height of 0.2958 loses 0.05916, and Y moves up by the same
                // amount, so views reaching into that bottom band count as overflowing.
                switch (sheet.SheetSetup.SheetSizeOption) {
                    case PaperSizeConstants.igIsoA4Tall:
                        var extend = InfSheetRange.Height / 5;
                        InfSheetRange.Height -= extend;
                        InfSheetRange.Y += extend;
                        break;
                    default:
                        break;
                }
            }
            #endregion Public Constructors

            #region Public Methods

            /// <summary>
            /// Reads the live origin and rounds it with the Round helper, so comparisons do not
            /// depend on tiny floating-point noise.
            /// </summary>
            public void UpdateViewOrigin() {
                view.GetOrigin(out double x, out double y);
                Round(ref x);
                Round(ref y);
                ViewOrigin = new Point(x, y);
            }

            /// <summary>
            /// Also updates the CenterCorner
            /// </summary>
            public void UpdateViewRange() {
                // The four range values are rounded and then used as two opposite corners.
                // Rect(Point, Point) builds the smallest rectangle holding both corners, so
                // Left/Right and Top/Bottom come out ordered whichever corner is larger.
                view.Range(out double t, out double l, out double b, out double r);
                Round(ref t);
                Round(ref l);
                Round(ref b);
                Round(ref r);
                ViewRange = new Rect(new Point(t, l), new Point(b, r));
                CenterCorner = new Point((ViewRange.Right + ViewRange.Left) / 2, (ViewRange.Top + ViewRange.Bottom) / 2);
            }

            public bool ScaleFactorChanged => ScaleFactor != view.ScaleFactor;

            /// <summary>
            /// True when any part of the view leaves the shrunken sheet area, which includes
            /// touching the 0.0006 margin or, on A4 portrait, the bottom band.
            /// </summary>
            public bool IsOverflowSheetRange => !InfSheetRange.Contains(ViewRange);

            /// <summary>
            /// True only when the view has no overlap at all with the full sheet.
            /// </summary>
            public bool IsOutsideSheet => !SheetRange.IntersectsWith(ViewRange);

            public double ViewArea() => ViewRange.Width * ViewRange.Height;

            public void ReduceScale(List<CachedDrawingView> OriginalDrawingViews) => MultiplyScale(OriginalDrawingViews, 0.5);

            public void EnlargeScale(List<CachedDrawingView> OriginalDrawingViews) => MultiplyScale(OriginalDrawingViews, 2);

            /// <summary>
            /// Starts from the live scale rather than the cached one, multiplies by the factor,
            /// quantizes the result and writes it back, then refreshes the range. For example, 0.2
            /// times 0.5 gives 0.1 before quantizing. Other cached views whose live scale now
            /// differs from their cached scale changed along with this one, so they are flagged as
            /// LinkedView.
            /// </summary>
            public void MultiplyScale(List<CachedDrawingView> OriginalDrawingViews, double factor) {
                ScaleFactor = view.ScaleFactor;
                ScaleFactor = QuantizeScaleFactor(ScaleFactor * factor);
                view.ScaleFactor = ScaleFactor;
                UpdateViewRange();
                if (OriginalDrawingViews != null) {
                    foreach (var view in OriginalDrawingViews) {
                        if (view.view.Equals(this.view)) { continue; }
                        if (view.ScaleFactorChanged) {
                            view.LinkedView = true;
                        }
                    }
                }
            }

            /// <summary>
            /// Uses the other view's stored CenterCorner without refreshing it. For example, if
            /// this view's centre is (0.15, 0.10) and the target is (0.12, 0.10), the origin moves
            /// by -0.03 in X. DoIdle lets Solid Edge apply the move before the range is read again.
            /// </summary>
            public void CenterView(CachedDrawingView cachedview) {
                var viewcenter = cachedview.CenterCorner;
                UpdateViewRange();
                var center = CenterCorner;
                var offsetx = center.X - viewcenter.X;
                var offsety = center.Y - viewcenter.Y;
                UpdateViewOrigin();
                view.SetOrigin(ViewOrigin.X - offsetx, ViewOrigin.Y - offsety);
                view.Application.DoIdle();
                UpdateViewRange();
                view.Application.DoIdle();
            }

            #endregion Public Methods
        }
    }
}
