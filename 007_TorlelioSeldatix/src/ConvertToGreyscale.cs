using System;
using System.Drawing;
using System.Drawing.Imaging;

namespace Torlelio.Seldatix
{
    /// <summary>
    /// Summary description for ConvertToGreyscale
    /// </summary>
    public class ConvertToGreyscale
    {
        /// <summary>
        /// Converts the bitmap in place and returns the same instance, so the caller's original is
        /// overwritten. An indexed-pixel bitmap makes Graphics.FromImage throw.
        /// </summary>
        public Bitmap Convert(Bitmap bitmap)
        {
            Bitmap newBitmap = ConvertPerceptiveMatrix(bitmap);
            return newBitmap;

        }// end method Convert()

        private void LoadBitmap()
        {
        }// end void method()



        private Bitmap ConvertAverageMatrix(Bitmap Bitmap)
        {
            // create a bitmap rect
            Rectangle Rect = new Rectangle(0, 0, Bitmap.Width, Bitmap.Height);
            // create a color matrix
            ColorMatrix Matrix = new ColorMatrix();
            // build the matrix
            Matrix[0, 0] = Matrix[0, 1] = Matrix[0, 2] =
            Matrix[1, 0] = Matrix[1, 1] = Matrix[1, 2] =
            Matrix[2, 0] = Matrix[2, 1] = Matrix[2, 2] = 0.33333334f;
            // create an imageattributes
            ImageAttributes Attributes = new ImageAttributes();
            // set the grayscale matrix
            Attributes.SetColorMatrix(Matrix);
            // create a graphics from the image
            Graphics Graphics = Graphics.FromImage(Bitmap);
            // draw the image using the attributes
            Graphics.DrawImage(Bitmap, Rect, 0, 0, Bitmap.Width, Bitmap.Height, GraphicsUnit.Pixel, Attributes);
            // dispose of the graphics
            Graphics.Dispose();
            // return the bitmap
            return Bitmap;
        } // end function ConvertAverageMatrix()


        private Bitmap ConvertPerceptiveMatrix(Bitmap Bitmap)
        {
            // create a bitmap rect
            Rectangle Rect = new Rectangle(0, 0, Bitmap.Width, Bitmap.Height);
            // create a color matrix
            ColorMatrix Matrix = new ColorMatrix();
            // build the matrix
            Matrix[0, 0] = Matrix[0, 1] = Matrix[0, 2] = 0.3f;
            // Weights 0.3 + 0.59 + 0.11 sum to 1.0, so white (255,255,255) maps to 255. Pure green
            // (0,255,0) maps to about 150.
            Matrix[1, 0] = Matrix[1, 1] = Matrix[1, 2] = 0.59f;
            Matrix[2, 0] = Matrix[2, 1] = Matrix[2, 2] = 0.11f;
            // create an imageattributes
            ImageAttributes Attributes = new ImageAttributes();
            // set the grayscale matrix
            Attributes.SetColorMatrix(Matrix);
            // create a graphics from the image
            Graphics Graphics = Graphics.FromImage(Bitmap);
            // draw the image using the attributes
            Graphics.DrawImage(Bitmap, Rect, 0, 0, Bitmap.Width, Bitmap.Height, GraphicsUnit.Pixel, Attributes);
            // dispose of the graphics
            Graphics.Dispose();
            // return the bitmap
            return Bitmap;
        } // end function ConvertPerceptiveMatrix()


        private Bitmap ConvertCubicPixel(Bitmap Bitmap)
        {
            // loop through length
            for (int x = 0; x < Bitmap.Width; x++)
            {
                // loop through height
                for (int y = 0; y < Bitmap.Height; y++)
                {
                    // convert pixels to greyscale
                    Bitmap.SetPixel(x, y, ColorToGreyCubic(Bitmap.GetPixel(x, y)));
                } // end for loop y
            } // end for loop x
            // return greyscale
            return Bitmap;
        } // end function ConvertCubicPixel()


        private Bitmap ConvertAveragePixel(Bitmap Bitmap)
        {
            // loop through length
            for (int x = 0; x < Bitmap.Width; x++)
            {
                // loop through height
                for (int y = 0; y < Bitmap.Height; y++)
                {
                    // convert pixels to greyscale
                    Bitmap.SetPixel(x, y, ColorToGreyAverage(Bitmap.GetPixel(x, y)));
                } // end for loop y
            } // end for loop x
            // return greyscale
            return Bitmap;
        } // end function ConvertAveragePixel()


        private Bitmap ConvertPerceptivePixel(Bitmap Bitmap)
        {
            // loop through length
            for (int x = 0; x < Bitmap.Width; x++)
            {
                // loop through height
                for (int y = 0; y < Bitmap.Height; y++)
                {
                    // convert pixels to greyscale
                    Bitmap.SetPixel(x, y, ColorToGreyPerceptive(Bitmap.GetPixel(x, y)));
                } // end for loop y
            } // end for loop x
            // return greyscale
            return Bitmap;
        } // end function ConvertPerceptivePixel()


        public Color ColorToGreyCubic(Color Color)
        {
            int Result = 0;
            // This is the geometric mean, with zero channels raised to 1 so that one black channel
            // does not force the result to 0. For example (R,G,B)=(8,64,1) gives the cube root of
            // 512, which is 8.
            Result = (int)(Math.Pow(Math.Max(((float)Color.B), 1) * Math.Max(((float)Color.G), 1) * Math.Max(((float)Color.R), 1), 1 / 3.0));
            return Color.FromArgb((int)Color.A, Result, Result, Result);
        } // end function ColorToGreyCubic()


        public Color ColorToGreyAverage(Color Color)
        {
            int Result = 0;
            // Integer division truncates, so (1,1,0) gives 0. The sum is at most 765, so it cannot
            // overflow.
            Result = (int)(Color.B + Color.G + Color.R) / 3;
            return Color.FromArgb((int)Color.A, Result, Result, Result);
        } // end function ColorToGreyAverage()


        public Color ColorToGreyPerceptive(Color Color)
        {
            int Result = 0;
            // The sum is truncated, not rounded, so the result can land 1 below a rounded value.
            // Alpha is carried through unchanged.
            Result = (int)((0.11f * Color.B) + (0.59f * Color.G) + (0.3f * Color.R));
            return Color.FromArgb((int)Color.A, Result, Result, Result);
        } // end function ColorToGreyPerceptive()


    } //  end class ConvertToGreyscale
}//  end namespace
