// Stand-in for PresentationCore's System.Windows.Media.Media3D.Vector3D (not available under Mono).
// Only the members the program calls; ToString/Parse use WPF's text format.
using System;

namespace System.Windows.Media.Media3D
{
    [Serializable]
    public struct Vector3D : IFormattable
    {
        public Vector3D(double x, double y, double z)
        {
            X = x;
            Y = y;
            Z = z;
        }

        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }

        /// <summary>
        /// The length is computed directly, so components above about 1e154 square to infinity and
        /// normalize to zero. WPF first scales by the largest component to avoid that.
        /// </summary>
        public void Normalize()
        {
            double length = Math.Sqrt(X * X + Y * Y + Z * Z);
            X /= length;
            Y /= length;
            Z /= length;
        }

        public void Negate()
        {
            X = -X;
            Y = -Y;
            Z = -Z;
        }

        public static Vector3D CrossProduct(Vector3D vector1, Vector3D vector2)
        {
            return new Vector3D(vector1.Y * vector2.Z - vector1.Z * vector2.Y,
                                vector1.Z * vector2.X - vector1.X * vector2.Z,
                                vector1.X * vector2.Y - vector1.Y * vector2.X);
        }

        public static Vector3D Parse(string source)
        {
            double[] v = Media3DText.Parse(source, 3);
            return new Vector3D(v[0], v[1], v[2]);
        }

        public override string ToString()
        {
            return Media3DText.Format(null, null, X, Y, Z);
        }

        public string ToString(IFormatProvider provider)
        {
            return Media3DText.Format(null, provider, X, Y, Z);
        }

        string IFormattable.ToString(string format, IFormatProvider provider)
        {
            return Media3DText.Format(format, provider, X, Y, Z);
        }
    }
}
