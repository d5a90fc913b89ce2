// Stand-in for PresentationCore's System.Windows.Media.Media3D.Matrix3D (not available under Mono).
// Row-vector convention as in WPF: p' = p * M, with the offsets in the fourth row and a w-divide.
using System;

namespace System.Windows.Media.Media3D
{
    /// <summary>
    /// A default Matrix3D here has every value zero, unlike WPF, where a default Matrix3D is the
    /// identity.
    /// </summary>
    [Serializable]
    public struct Matrix3D
    {
        public Matrix3D(double m11, double m12, double m13, double m14,
                        double m21, double m22, double m23, double m24,
                        double m31, double m32, double m33, double m34,
                        double offsetX, double offsetY, double offsetZ, double m44)
        {
            M11 = m11; M12 = m12; M13 = m13; M14 = m14;
            M21 = m21; M22 = m22; M23 = m23; M24 = m24;
            M31 = m31; M32 = m32; M33 = m33; M34 = m34;
            OffsetX = offsetX; OffsetY = offsetY; OffsetZ = offsetZ; M44 = m44;
        }

        public double M11 { get; set; }
        public double M12 { get; set; }
        public double M13 { get; set; }
        public double M14 { get; set; }
        public double M21 { get; set; }
        public double M22 { get; set; }
        public double M23 { get; set; }
        public double M24 { get; set; }
        public double M31 { get; set; }
        public double M32 { get; set; }
        public double M33 { get; set; }
        public double M34 { get; set; }
        public double OffsetX { get; set; }
        public double OffsetY { get; set; }
        public double OffsetZ { get; set; }
        public double M44 { get; set; }

        public Point3D Transform(Point3D point)
        {
            double x = point.X * M11 + point.Y * M21 + point.Z * M31 + OffsetX;
            double y = point.X * M12 + point.Y * M22 + point.Z * M32 + OffsetY;
            double z = point.X * M13 + point.Y * M23 + point.Z * M33 + OffsetZ;
            double w = point.X * M14 + point.Y * M24 + point.Z * M34 + M44;
            if (w != 1.0)
            {
                x /= w;
                y /= w;
                z /= w;
            }
            return new Point3D(x, y, z);
        }
    }
}
