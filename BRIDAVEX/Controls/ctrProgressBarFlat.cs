/*
 * Draws a flat progress bar itself. The Minimum, Maximum and Value setters keep min ≤ value ≤ max,
 * and ProgressValue is a percent view of the same range. OnPaint draws the fill width, the border
 * and the centred counter. Every setter invalidates the control, and Value also repaints at once.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace BRIDAVEX.Controls
{
   /// <summary>
   /// A flat progress bar: a filled part in ProgressColor, an optional border and an optional
   /// counter text (Value / Maximum) in CounterColor. Value must lie within Minimum and Maximum.
   /// </summary>
   public class ctrProgressBarFlat : UserControl
   {
      public enum CounterColors { Black, White, Gray }
      public enum ProgressColors { DarkGreen, Blue, Red, Gray }

      private int _min, _max, _value;

      public ctrProgressBarFlat()
      {
         // UserPaint with double buffering lets OnPaint draw everything without flicker.
         // ResizeRedraw repaints the whole control on resize.
         SetStyle(ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.UserPaint | ControlStyles.ResizeRedraw, true);
         ShowBorder = true;
         ShowCounter = true;
      }

      public int Minimum
      {
         get { return _min; }
         // Raising the minimum pulls the others up: with max 20 and value 10, setting min to 50
         // makes all three 50. Maximum does the same downward. Both clamp silently, while Value
         // throws.
         set { _min = value; if (_max < _min) _max = _min; if (_value < _min) _value = _min; Invalidate(); }
      }

      public int Maximum
      {
         get { return _max; }
         set { _max = value; if (_min > _max) _min = _max; if (_value > _max) _value = _max; Invalidate(); }
      }

      public int Value
      {
         get { return _value; }
         set
         {
            if (value < _min || value > _max)
               throw new ArgumentOutOfRangeException("Value", value, "Value must lie between Minimum and Maximum.");
            _value = value;
            Invalidate();
            // Update paints at once, so the bar moves even while a long loop keeps the UI thread
            // busy.
            Update();
         }
      }

      /// <summary>The progress in percent of the range (0 to 100).</summary>
      [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
      public int ProgressValue
      {
         // With min 0, max 200 and value 50 the result is 25. Equal bounds give 0.
         get { return _max == _min ? 0 : (int)Math.Round(100.0 * (_value - _min) / (_max - _min)); }
         // The percent is clamped to 0–100 and ignored when max ≤ min. With min 10 and max 30,
         // setting 50 gives Value 10 + round(20·50/100) = 20.
         set { if (_max > _min) Value = _min + (int)Math.Round((_max - _min) * Math.Max(0, Math.Min(100, value)) / 100.0); }
      }

      public CounterColors CounterColor { get; set; }
      public ProgressColors ProgressColor { get; set; }
      public bool ShowBorder { get; set; }
      public bool ShowBorderOfCounter { get; set; }
      public bool ShowCounter { get; set; }

      private static Color ToColor(ProgressColors c)
      {
         // Any unlisted value falls to the default colour.
         switch (c)
         {
            case ProgressColors.Blue: return Color.RoyalBlue;
            case ProgressColors.Red: return Color.Firebrick;
            case ProgressColors.Gray: return Color.Gray;
            default: return Color.DarkGreen;
         }
      }

      private static Color ToColor(CounterColors c)
      {
         switch (c)
         {
            case CounterColors.White: return Color.White;
            case CounterColors.Gray: return Color.Gray;
            default: return Color.Black;
         }
      }

      protected override void OnPaint(PaintEventArgs e)
      {
         Graphics g = e.Graphics;
         Rectangle r = ClientRectangle;
         g.Clear(BackColor);
         // The fill width is the inner width without the 1-pixel border on each side. The long
         // cast keeps the product from overflowing. With width 102, range 0–200 and value 50 the
         // fill is 100·50/200 = 25 pixels.
         int w = _max == _min ? 0 : (int)((long)(r.Width - 2) * (_value - _min) / (_max - _min));
         using (var b = new SolidBrush(ToColor(ProgressColor)))
            g.FillRectangle(b, r.X + 1, r.Y + 1, w, r.Height - 2);
         if (ShowBorder)
            using (var p = new Pen(Color.DimGray)) g.DrawRectangle(p, r.X, r.Y, r.Width - 1, r.Height - 1);
         if (ShowCounter)
         {
            // The counter shows the raw Value and Maximum, not offsets from Minimum.
            string text = _value + " / " + _max;
            SizeF s = g.MeasureString(text, Font);
            float x = (r.Width - s.Width) / 2, y = (r.Height - s.Height) / 2;
            // Paints a background box behind the text so it stays readable over the fill.
            if (ShowBorderOfCounter)
               using (var bb = new SolidBrush(BackColor)) g.FillRectangle(bb, x - 2, y, s.Width + 4, s.Height);
            using (var tb = new SolidBrush(ToColor(CounterColor))) g.DrawString(text, Font, tb, x, y);
         }
      }
   }
}
