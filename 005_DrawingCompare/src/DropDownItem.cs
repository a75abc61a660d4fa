/*
 * Builds drop-down entries that pair display text with a color and a 16x16 swatch bitmap; every
 * constructor routes through init, which sets the text, stores the color and paints the swatch.
 */
using System.Drawing;

namespace DrawingCompare {
	/// <summary>
	/// Item with a value that can also be displayed as a colored image.
	/// </summary>
	public sealed class DropDownItem {
		public string Value { get; set; }

		public Bitmap Image { get; set; }

		public Color Color { get; set; }

		public DropDownItem(string name) {
			init(name, Color.FromName(name));
		}

		public DropDownItem(Color color, string colorName) {
			init(colorName, color);
		}

		/// <summary>
		/// The color is looked up by colorName, but the localized name is what gets displayed.
		/// </summary>
		public DropDownItem(string colorName, string colorLocalizedName) {
			init(colorLocalizedName, Color.FromName(colorName));
		}

		/// <summary>
		/// List controls show this text.
		/// </summary>
		public override string ToString() {
			return Value;
		}


		private void init(string name, Color color) {
			Value = name;
			Image = new Bitmap(16, 16);
			using (Graphics g = Graphics.FromImage(Image)) {
				Color = color;
				using (Brush brush = new SolidBrush(Color)) {
					g.DrawRectangle(Pens.White, 0, 0, Image.Width, Image.Height);
					// The fill starts one pixel in, so the white outline stays visible along the
					// top and left edges.
					g.FillRectangle(brush, 1, 1, Image.Width - 1, Image.Height - 1);
				}
			}
		}
	}
}
