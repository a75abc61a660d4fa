using System;
using System.Drawing;
using System.Drawing.Imaging;

namespace DrawingCompare
{
    /// <summary>
    /// Class wrapper for operations with image.
    /// </summary>
    public class ImageWrapper
    {
        /// <summary>
        /// Comparisons are rendered in these default colors; user colors are only swapped in when
        /// an image is shown.
        /// </summary>
        private readonly static Color m_firstFileDefaultColor = Color.Green;
        private readonly static Color m_secondFileDefaultColor = Color.Blue;
        private readonly static Color m_backgroundDefaultColor = Color.White;

        private const int MARGIN = 10;
        /// <summary>
        /// Bytes per 32bpp pixel.
        /// </summary>
        private const int PIXEL_SIZE = 4;

        private Bitmap m_image;

        /// <summary>
        /// Default first file color.
        /// </summary>
        public static Color FirstFileDefaultColor
        {
            get
            {
                return m_firstFileDefaultColor;
            }
        }

        /// <summary>
        /// Default second file color.
        /// </summary>
        public static Color SecondFileDefaultColor
        {
            get
            {
                return m_secondFileDefaultColor;
            }
        }

        /// <summary>
        /// Default background color.
        /// </summary>
        public static Color BackgroundDefaultColor
        {
            get
            {
                return m_backgroundDefaultColor;
            }
        }

        /// <summary>
        /// Create instance of <see cref="ImageWrapper"/>.
        /// </summary>
        /// <param name="image"><see cref="Bitmap"/> with default color.</param>
        public ImageWrapper(Bitmap image)
        {
            // Keeps the bitmap without copying, so the caller must not dispose it while this
            // wrapper is in use.
            m_image = image;
        }

        /// <summary>
        /// Create instance of <see cref="ImageWrapper"/>.
        /// </summary>
        /// <param name="image"><see cref="Bitmap"/> with default color.</param>
        /// <param name="firstFileColor">First file color.</param>
        /// <param name="secondFileColor">Second file color.</param>
        /// <param name="backgroundColor">Background color.</param>
        public ImageWrapper(Bitmap image, Color firstFileColor, Color secondFileColor, Color backgroundColor)
        {
            // Maps user colors back to the defaults on a copy, so the caller's bitmap is left
            // unchanged.
            var clonedImage = new Bitmap(image);
            changeColor(clonedImage, firstFileColor, m_firstFileDefaultColor, secondFileColor,
                m_secondFileDefaultColor, backgroundColor, m_backgroundDefaultColor);
            m_image = clonedImage;
        }

        /// <summary>
        /// Change color on internal <see cref="Bitmap"/>.
        /// </summary>
        /// <param name="firstFileColor">First file color.</param>
        /// <param name="secondFileColor">Second file color.</param>
        /// <param name="backgroundColor">Background color.</param>
        /// <returns>Changed <see cref="Bitmap"/>.</returns>
        public Bitmap GetImage(Color firstFileColor, Color secondFileColor, Color backgroundColor)
        {
            // Each call works on a fresh copy, so the stored image always stays in default colors.
            var clonedImage = new Bitmap(m_image);
            changeColor(clonedImage, m_firstFileDefaultColor, firstFileColor, m_secondFileDefaultColor,
                secondFileColor, m_backgroundDefaultColor, backgroundColor);
            return clonedImage;
        }

        /// <summary>
        /// Gets the coordinates for the cropping. Searches for the top and left bottom non colored pixels.
        /// </summary>
        /// <param name="originalBitmap">Image.</param>
        /// <param name="backgroundColor">Background color.</param>
        /// <param name="length">Pixel count.</param>
        /// <returns>Cropping rectangle coordinates.</returns>
        public static Rectangle GetCropCoordinates(Bitmap originalBitmap, int backgroundColor, int length )
        {
            // Locked as 32bpp ARGB so each int is a whole pixel; length must not exceed width
            // times height.
            BitmapData origBits = originalBitmap.LockBits(
                    new Rectangle(0, 0, originalBitmap.Width, originalBitmap.Height), ImageLockMode.ReadWrite,
                           PixelFormat.Format32bppArgb);

            int left_x = int.MaxValue;
            int top_y = int.MaxValue;
            int right_x = int.MinValue;
            int bottom_y = int.MinValue;

            unsafe
            {
                int* origArrPtr = (int*)origBits.Scan0.ToPointer();

                // For every pixel
                for (int i = 0; i < length; i++)
                {
                    // Find min x,y, and max x,y pixel positions that are not background
                    if (*origArrPtr != backgroundColor)
                    {
                        // x is the column and y the row of pixel i; for example, with width 800, i
                        // = 1650 gives x 50, y 2.
                        left_x = Math.Min(left_x, i % originalBitmap.Width);
                        top_y = Math.Min(top_y, i / originalBitmap.Width);
                        right_x = Math.Max(right_x, i % originalBitmap.Width);
                        bottom_y = Math.Max(bottom_y, i / originalBitmap.Width);
                    }

                    origArrPtr++;
                }
            }

            // If not found, fall back to the whole range
            left_x = left_x == int.MaxValue ? 0 : left_x;
            top_y = top_y == int.MaxValue ? 0 : top_y;
            // With no content, right and bottom become the last column and row of the image.
            right_x = right_x == int.MinValue ? originalBitmap.Width - 1 : right_x;
            bottom_y = bottom_y == int.MinValue ? originalBitmap.Height - 1 : bottom_y;

            originalBitmap.UnlockBits(origBits);
            origBits = null;

            // Adds a 10-pixel margin on each side, kept within the image.
            return Rectangle.Intersect(new Rectangle(0, 0, originalBitmap.Width, originalBitmap.Height),
                            new Rectangle(left_x > MARGIN ? left_x - MARGIN : 0,
                            top_y > MARGIN ? top_y - MARGIN : 0,
                            right_x - left_x + MARGIN + 1 + MARGIN,
                            bottom_y - top_y + MARGIN + 1 + MARGIN));
        }

        /// <summary>
        /// Change first file, second file and background colors of the <see cref="Bitmap"/>.
        /// </summary>
        /// <param name="source"><see cref="Bitmap"/> for processing.</param>
        /// <param name="firstFileOldColor">First file old color.</param>
        /// <param name="firstFileNewColor">First file new color.</param>
        /// <param name="secondFileOldColor">Second file old color.</param>
        /// <param name="secondFileNewColor">Second file new color.</param>
        /// <param name="backgroundOldColor">Background old color.</param>
        /// <param name="backgroundNewColor">Background new color.</param>
        private void changeColor(Bitmap source, Color firstFileOldColor, Color firstFileNewColor,
            Color secondFileOldColor, Color secondFileNewColor, Color backgroundOldColor, Color backgroundNewColor)
        {
            // All three color pairs are remapped in one draw, so a pixel is changed at most once
            // even if one pair's new color is another pair's old color.
            using (Graphics g = Graphics.FromImage(source))
            {
                //set the attribute for remapping colors
                ImageAttributes attr = new ImageAttributes();

                int width = source.Width;
                int height = source.Height;

                //map old colors to new colors
                ColorMap firstFileColorMap = new ColorMap();
                ColorMap secondFileColorMap = new ColorMap();
                ColorMap backgroundColorMap = new ColorMap();

                firstFileColorMap.OldColor = firstFileOldColor;
                firstFileColorMap.NewColor = firstFileNewColor;

                secondFileColorMap.OldColor = secondFileOldColor;
                secondFileColorMap.NewColor = secondFileNewColor;
                
                backgroundColorMap.OldColor = backgroundOldColor;
                backgroundColorMap.NewColor = backgroundNewColor;

                ColorMap[] map = { firstFileColorMap, secondFileColorMap, backgroundColorMap };

                // The remap only matches exact ARGB values; anti-aliased pixels of other shades
                // keep their colors.
                attr.SetRemapTable(map, ColorAdjustType.Bitmap);

                //draw the image onto itself 
                //using the color remap table
                g.DrawImage(source, new Rectangle(0, 0, width, height),
                                0, 0, width, height, GraphicsUnit.Pixel, attr);
            }
        }
    }
}
