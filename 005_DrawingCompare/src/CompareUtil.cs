/*
 * Compares two rendered sheet images pixel by pixel and builds a third image that marks the
 * differences. Compare locks all three bitmaps as 32-bit ARGB and passes their raw pointers to the
 * private loop, which colors each result pixel and counts mismatches. The locks are released in a
 * finally block, and the return value is the percentage of differing pixels, from 0 to 100.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;

namespace DrawingCompare
{
    /// <summary>
    /// Class wrapper for operations with image.
    /// </summary>
    public static class CompareUtil
    {
        /// <summary>
        /// Compare two images.
        /// </summary>
        /// <param name="originalBitmap">Original.</param>
        /// <param name="modifiedBitmap">Modified.</param>
        /// <param name="differenceBmp">Difference.</param>
        public static float Compare(
            Bitmap originalBitmap,
            Bitmap modifiedBitmap,
            Color originalDocColor,
            Color modifiedDocColor,
            int backgroundColor,
            Color differenceBackgroundColor,
            out Bitmap differenceBmp)
        {
            // The difference image takes the original's size, and that size also sets how many
            // pixels are read from every buffer.
            differenceBmp = new Bitmap(originalBitmap.Width, originalBitmap.Height);

            // These are declared outside the try so that the finally block can tell which bitmaps
            // were actually locked.
            BitmapData origBits = null, modifBits = null, resultBits = null;
            float differentPixelsPercent = 0;
            try
            {
                // Locking as Format32bppArgb makes every pixel one int in the same layout as
                // Color.ToArgb, so plain int comparisons against the color arguments work.
                origBits = originalBitmap.LockBits(
                    new Rectangle(0, 0, originalBitmap.Width, originalBitmap.Height), ImageLockMode.ReadWrite,
                           PixelFormat.Format32bppArgb);

                modifBits = modifiedBitmap.LockBits(
                    new Rectangle(0, 0, modifiedBitmap.Width, modifiedBitmap.Height), ImageLockMode.ReadWrite,
                           PixelFormat.Format32bppArgb);

                resultBits = differenceBmp.LockBits(
                    new Rectangle(0, 0, differenceBmp.Width, differenceBmp.Height), ImageLockMode.ReadWrite,
                           PixelFormat.Format32bppArgb);

                // At 32 bits per pixel, rows carry no padding, so the pixels form one run of width
                // × height ints; a 1000 × 800 sheet gives 800000.
                int length = differenceBmp.Width * differenceBmp.Height;

                compare(origBits.Scan0, originalDocColor.ToArgb(), modifBits.Scan0,
                    modifiedDocColor.ToArgb(), resultBits.Scan0, backgroundColor, length, differenceBackgroundColor.ToArgb(), out differentPixelsPercent);
            }
            finally
            {
                // Each lock is released only if it was taken, so a failure while locking the
                // second or third bitmap still unlocks the earlier ones.
                if (origBits != null)
                {
                    originalBitmap.UnlockBits(origBits);
                    origBits = null;
                }

                if (modifBits != null)
                {
                    modifiedBitmap.UnlockBits(modifBits);
                    modifBits = null;
                }

                if (resultBits != null)
                {
                    differenceBmp.UnlockBits(resultBits);
                    resultBits = null;
                }
            }

            return differentPixelsPercent;
        }

        /// <summary>
        /// Compares bytes from memory with unsafe code.
        /// </summary>
        /// <param name="originalArrayPtr">Pointer to the first image bytes in memory.</param>
        /// <param name="originalColor">First image color.</param>
        /// <param name="modifiedArrayPtr">Pointer to the second image bytes in memory.</param>
        /// <param name="modifiedColor">Second image color.</param>
        /// <param name="resultArrayPtr">Pointer to the result array bytes in memory.</param>
        /// <param name="backgroundColor">Background color.</param>
        /// <param name="length">Length of the bitmaps (width x height).</param>
        /// <param name="differenceBackgroundColor">Background color of the difference image.</param>
        private static unsafe void compare(IntPtr originalArrayPtr, int originalColor,
            IntPtr modifiedArrayPtr, int modifiedColor, IntPtr resultArrayPtr, int backgroundColor,
            int length, int differenceBackgroundColor, out float differentPixelsPercent)
        {
            int* firstArrPtr = (int*)originalArrayPtr.ToPointer();
            int* secondArrPtr = (int*)modifiedArrayPtr.ToPointer();
            int* resultArrPtr = (int*)resultArrayPtr.ToPointer();
            int differentPixelsCount = 0;

            for (int i = 0; i < length; i++)
            {
                // Whole ARGB values are compared, so a one-unit change in any channel counts as a
                // difference.
                if (*firstArrPtr != *secondArrPtr)
                {
                    // A differing pixel that is background in the modified image existed only in
                    // the original, so it gets the original color; any other difference gets the
                    // modified color, and matching pixels get the difference background.
                    differentPixelsCount++;
                    *resultArrPtr = *secondArrPtr == backgroundColor ? originalColor : modifiedColor;
                }
                else
                {
                    *resultArrPtr = differenceBackgroundColor;
                }

                firstArrPtr++;
                secondArrPtr++;
                resultArrPtr++;
            }

            // For example, 8000 differing pixels out of 800000 give 8000 / 800000 × 100 = 1.
            differentPixelsPercent = (float)differentPixelsCount / (float)length * 100;
        }
    }
}
