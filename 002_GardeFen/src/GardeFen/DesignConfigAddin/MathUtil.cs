/*
 * Converts between 4x4 jagged double arrays and System.Numerics Matrix4x4, and builds, multiplies
 * and inverts transforms with it. Each public operation that takes arrays reads them into a
 * Matrix4x4 with MatrixFromArray, does the math in float, and writes the result back with
 * MatrixToArray. So every value passes through float and keeps only about seven significant
 * digits. Matrix4x4 uses row vectors, so the translation sits in the fourth row of the array, not
 * the fourth column.
 */
using System.Linq;
using System.Numerics;

namespace GardeFen.DesignConfigAddin
{
    static class MathUtil
    {
        /// <summary>
        /// Standard identity EYE matrix:
        /// </summary>
        public static double[][] EyeMatrix
        {
            // Builds a new array on every call, so a caller can change the result without
            // affecting later calls.
            get { return new double[][] { new double[] { 1, 0, 0, 0 }, new double[] { 0, 1, 0, 0 }, new double[] { 0, 0, 1, 0 }, new double[] { 0, 0, 0, 1 } }; }
        }

        /// <summary>
        /// Create Rotational matrix from rotation angle in radiants
        /// </summary>
        /// <param name="AngX"></param>
        /// <param name="AngY"></param>
        /// <param name="AngZ"></param>
        /// <returns></returns>
        public static double[][] RotoMatrix(double AngX, double AngY, double AngZ)
        {
            var rotX = Matrix4x4.CreateRotationX((float)AngX);
            var rotY = Matrix4x4.CreateRotationY((float)AngY);
            var rotZ = Matrix4x4.CreateRotationZ((float)AngZ);
            // With row vectors, this order rotates about X first, then Y, then Z.
            var MX = rotX * rotY * rotZ;
            return MatrixToArray(MX);
        }

        public static double[][] TransformMatrix(double OffsX, double OffsY, double OffsZ, double AngX, double AngY, double AngZ)
        {
            var rotX = Matrix4x4.CreateRotationX((float)AngX);
            var rotY = Matrix4x4.CreateRotationY((float)AngY);
            var rotZ = Matrix4x4.CreateRotationZ((float)AngZ);
            var MX = rotX * rotY * rotZ;
            // Setting Translation overwrites M41..M43, so the offset lands in row index 3 of the
            // returned array.
            MX.Translation = new Vector3((float)OffsX, (float)OffsY, (float)OffsZ);
            return MatrixToArray(MX);
        }



        public static double[][] MultiplyMatrix(double[][] MX1, double[][] MX2)
        {
            //Fix for SolidEdge array that has additional columns per row
            Matrix4x4 M1 = MatrixFromArray(MX1);
            Matrix4x4 M2 = MatrixFromArray(MX2);
            // Under the row-vector convention, M1's transform is applied before M2's.
            var MX = M1 * M2;
            return MatrixToArray(MX);
        }

        public static double[][] InverseMatrix(double[][] MX)
        {
            //Fix for SolidEdge array that has additional columns per row
            Matrix4x4 M1 = MatrixFromArray(MX);
            // The bool result is not used, so M2 is returned whether or not the inversion
            // succeeds.
            Matrix4x4.Invert(M1, out Matrix4x4 M2);
            return MatrixToArray(M2);
        }

        public static double[][] MatrixToArray(Matrix4x4 MX)
        {
            return new double[][] { new double[] { MX.M11, MX.M12, MX.M13, MX.M14 },
                    new double[] { MX.M21, MX.M22, MX.M23, MX.M24 },
                    new double[] { MX.M31, MX.M32, MX.M33, MX.M34 },
                    new double[] { MX.M41, MX.M42, MX.M43, MX.M44 } };
        }

        public static Matrix4x4 MatrixFromArray(double[][] MX)
        {
            // Only the first four entries of the first four rows are read, so longer rows are
            // accepted. Any row or array shorter than four throws IndexOutOfRangeException.
            return new Matrix4x4((float)MX[0][0], (float)MX[0][1], (float)MX[0][2], (float)MX[0][3],
                (float)MX[1][0], (float)MX[1][1], (float)MX[1][2], (float)MX[1][3],
                (float)MX[2][0], (float)MX[2][1], (float)MX[2][2], (float)MX[2][3],
                (float)MX[3][0], (float)MX[3][1], (float)MX[3][2], (float)MX[3][3]);
        }
    }
}
