/*
 * Builds test profiles: a fixed arch in the XML form the host exports, straight-line polygons
 * written as that XML and parsed by ADEProfile, and corner arrays for rectangles. It also sums the
 * areas of a TriRect list.
 */
using System.Collections;
using System.Globalization;
using System.Text;

namespace ADEWrapper.Tests
{
    // profile XML as the host exports it
    internal static class Profiles
    {
        /// <summary>
        /// The invariant format writes numbers with a '.' decimal point whatever the test machine's
        /// culture.
        /// </summary>
        internal static readonly NumberFormatInfo Nfi = NumberFormatInfo.InvariantInfo;

        // 4000 x 2000 rectangle whose top is a half circle (centre 2000,2000, radius 2000)
        internal const string ArchXml =
            "<Profile Perimeter=\"0\" Area=\"0\"><Loops Count=\"1\"><Loop Count=\"4\">" +
            "<VirPrim Kind=\"2\"><StartPoint x=\"0\" y=\"0\"/><EndPoint x=\"4000\" y=\"0\"/></VirPrim>" +
            "<VirPrim Kind=\"2\"><StartPoint x=\"4000\" y=\"0\"/><EndPoint x=\"4000\" y=\"2000\"/></VirPrim>" +
            "<VirPrim Kind=\"5\" Radius=\"2000\" StartAngle=\"0\" EndAngle=\"180\"><CenterPoint x=\"2000\" y=\"2000\"/></VirPrim>" +
            "<VirPrim Kind=\"2\"><StartPoint x=\"0\" y=\"2000\"/><EndPoint x=\"0\" y=\"0\"/></VirPrim>" +
            "</Loop></Loops></Profile>";

        // loops of straight lines through the given corners (x0,y0,x1,y1,...)
        internal static ADEProfile Polygon(params double[][] loops)
        {
            StringBuilder xml = new StringBuilder();
            xml.AppendFormat(Nfi, "<Profile Perimeter=\"0\" Area=\"0\"><Loops Count=\"{0}\">", loops.Length);
            foreach (double[] c in loops)
            {
                // Corners come as x,y pairs; an odd trailing value is dropped by the integer
                // division.
                int n = c.Length / 2;
                xml.AppendFormat(Nfi, "<Loop Count=\"{0}\">", n);
                for (int i = 0; i < n; i++)
                {
                    // j wraps to 0, so the last line closes the loop at the first corner. For
                    // example, a Rect gives four lines, the last from (l,t) to (l,b).
                    int j = (i + 1) % n;
                    xml.AppendFormat(Nfi, "<VirPrim Kind=\"2\"><StartPoint x=\"{0}\" y=\"{1}\"/><EndPoint x=\"{2}\" y=\"{3}\"/></VirPrim>",
                        c[2 * i], c[2 * i + 1], c[2 * j], c[2 * j + 1]);
                }
                xml.Append("</Loop>");
            }
            xml.Append("</Loops></Profile>");
            return new ADEProfile(xml.ToString());
        }

        internal static double[] Rect(double l, double b, double r, double t)
        {
            // The corners go counter-clockwise from bottom left when l < r and b < t.
            return new double[] { l, b, r, b, r, t, l, t };
        }

        internal static double SumOfAreas(ArrayList triRects)
        {
            double sum = 0;
            foreach (ADETriRect tri in triRects)
                sum += tri.Area;
            return sum;
        }
    }
}
