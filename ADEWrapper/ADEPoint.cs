/*
 * Holds a 2-D or 3-D point in doubles and converts it three ways: from the x, y and optional z
 * attributes of an XML element, to an XML element with only x and y, and to a single-precision
 * drawing point.
 */
using System;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Xml.XPath;

namespace ADEWrapper
{
    public class ADEPoint
    {
        private double _x;
        private double _y;
        private double _z;

        public double X { get { return _x; } set { _x = value; } }
        public double Y { get { return _y; } set { _y = value; } }
        public double Z { get { return _z; } set { _z = value; } }

        /// <summary>
        /// Z keeps its default of 0, so this is a point in the plane.
        /// </summary>
        public ADEPoint(double x, double y)
        {
            _x = x;
            _y = y;
        }

        public ADEPoint(double x, double y, double z)
        {
            _x = x;
            _y = y;
            _z = z;
        }

        // reads an element like <EndPoint x=".." y=".."/> (any element name, z optional)
        public ADEPoint(string XML)
        {
            XPathNavigator nav = new XPathDocument(new StringReader(XML)).CreateNavigator();
            // A missing x or y attribute makes SelectSingleNode return null and the read fails;
            // only z may be absent, and then it stays 0.
            _x = nav.SelectSingleNode("*/@x").ValueAsDouble;
            _y = nav.SelectSingleNode("*/@y").ValueAsDouble;
            XPathNavigator z = nav.SelectSingleNode("*/@z");
            if (z != null)
                _z = z.ValueAsDouble;
        }

        public string ToXML(NumberFormatInfo nfi, string nodeName)
        {
            // Z is not written, so a 3-D point read from XML comes back without it; nfi sets the
            // decimal separator.
            return string.Format(nfi, "<{0} x=\"{1}\" y=\"{2}\"/>", nodeName, _x, _y);
        }

        public PointF ToPointF()
        {
            // The cast to float drops precision beyond about seven significant digits.
            return new PointF((float)_x, (float)_y);
        }
    }
}
