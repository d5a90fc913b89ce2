// Stand-in for PresentationCore's System.Windows.Media.Media3D.Point3D (not available under Mono).
// Only the members the program calls; ToString/Parse use WPF's text format ("x,y,z", ';' when ',' is the decimal separator).
using System;
using System.Globalization;

namespace System.Windows.Media.Media3D
{
    [Serializable]
    public struct Point3D : IFormattable
    {
        public Point3D(double x, double y, double z)
        {
            X = x;
            Y = y;
            Z = z;
        }

        public double X { get; set; }
        public double Y { get; set; }
        public double Z { get; set; }

        public static Point3D Parse(string source)
        {
            double[] v = Media3DText.Parse(source, 3);
            return new Point3D(v[0], v[1], v[2]);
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

    internal static class Media3DText
    {
        internal static string Format(string format, IFormatProvider provider, params double[] values)
        {
            NumberFormatInfo nfi = NumberFormatInfo.GetInstance(provider);
            string separator = nfi.NumberDecimalSeparator.Length > 0 && nfi.NumberDecimalSeparator[0] == ',' ? ";" : ",";
            string[] parts = new string[values.Length];
            for (int i = 0; i < values.Length; i++)
            {
                parts[i] = values[i].ToString(format, provider);
            }
            return string.Join(separator, parts);
        }

        internal static double[] Parse(string source, int count)
        {
            if (source == null)
            {
                throw new ArgumentNullException("source");
            }
            // This stub drops empty entries between separators, so "1,,2,3" parses as three
            // numbers, and it throws FormatException on a wrong count. WPF's Point3D.Parse rejects
            // both empty tokens and wrong counts with InvalidOperationException.
            string[] parts = source.Split(new char[] { ',', ' ', '\t', '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);
            if (parts.Length != count)
            {
                throw new FormatException("Expected " + count + " numbers: " + source);
            }
            double[] values = new double[count];
            for (int i = 0; i < count; i++)
            {
                values[i] = double.Parse(parts[i], NumberStyles.Float, CultureInfo.InvariantCulture);
            }
            return values;
        }
    }
}
