using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace GardeFen.DesignConfigAddin
{
	static class GraphicUtil
	{
		/// <summary>
		/// Returns a new bitmap the size of imgBack; the caller owns and must dispose it.
		/// </summary>
		public static Bitmap OverlayImages(Image imgBack, Image imgOver, Rectangle? overPos = null)
		{
			Bitmap bitmapOut = null;
			Graphics g = null;
			try
			{
				// Create the working bitmap + graphics
				bitmapOut = new Bitmap (imgBack.Size.Width, imgBack.Size.Height);
				g = Graphics.FromImage (bitmapOut);

				// If on position for the over image is set, overlay to the whole picture
				if (!overPos.HasValue)
				{
					// With no rectangle, the overlay is stretched over the whole output.
					overPos = new Rectangle(0, 0, bitmapOut.Width, bitmapOut.Height);
				}

				// Paint the icons over each other
				g.DrawImage (imgBack, 0, 0);
				if (imgOver != null) g.DrawImage (imgOver, overPos.Value);
			}
			catch (Exception)
			{
				
			}
			finally
			{
				if (g != null) g.Dispose();
			}
			return bitmapOut;
		}

		/// <summary>
		/// Returns the X Dpi value of a specific control
		/// </summary>
		/// <param name="control"></param>
		/// <returns></returns>
		public static float GetDPI(this Control control)
		{
			// Needs a control whose handle can be created; the Graphics is disposed after reading.
			var gfx = control.CreateGraphics();
			try
			{
				return gfx.DpiX;
			}
			finally
			{
				gfx.Dispose();
			}
		}
		public static SizeF GetDPISize(this Control control)
		{
			var gfx = control.CreateGraphics();
			try
			{
				return new SizeF(gfx.DpiX, gfx.DpiY);
			}
			finally
			{
				gfx.Dispose();
			}
		}
		public static bool IsHighDPI(Control control)
		{
			// Threshold 100 means 96 DPI is not high; 120 and 144 are.
			return GetDPI(control) >= 100;
		}
		
		#region IncreaseByDpi
		/// <summary>
		/// Returns the multiplied value of the supplied int with the multiply factor of the supplied dpi value
		/// </summary>
		/// <param name="currentValue"></param>
		/// <param name="dpi"></param>
		/// <returns></returns>
		public static Int32 IncreaseByDpi_Int(Int32 currentValue, float dpi)
		{
			// Rounds via Convert; e.g. 17 at 120 DPI gives 25.5, which rounds to even, 26.
			return Convert.ToInt32(currentValue * MultiplyFactorByDpi(dpi));
		}
		
		/// <summary>
		/// Returns the multiply factor in which the supplied control should be adjusted.
		/// For low res (&lt;=100 dpi) this is 1, 
		/// for high res (&gt;100 dpi) this is 1.5
		/// for hightest res  (&gt;144 dpi) thiss is 2
		/// </summary>
		/// <param name="dpi"></param>
		/// <returns></returns>
		public static float MultiplyFactorByDpi (float dpi)
		{
			// Thresholds are exclusive: 144 gives 1.5, 145 gives 2; 100 gives 1.
			if (dpi > 144) return 2.0f;
			if (dpi > 100) return 1.5f;
			return 1.0f;
		}
		#endregion
	}
}
