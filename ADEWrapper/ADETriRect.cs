/*
 * Holds one area figure: up to three lengths a, b and c, a stored area, its kind and an attached
 * profile. The XML constructor reads all of these from a TriRect element. CalculateFormula turns
 * the stored numbers into readable Formula and Result text, and ToXML writes every field back into
 * the same element shape.
 */
using System.Xml.XPath;
using System.IO;
using System.Globalization;

namespace ADEWrapper
{
    /// <summary>
    /// The constructor casts the numeric Kind attribute straight to this enum and ToXML writes it
    /// back as an integer, so member order fixes the stored numbers.
    /// </summary>
    public enum ADETriRectAreaType  { ADETriRectUndefined = 0, ADETriRectRectangle, 
			ADETriRectRightTriangle, ADETriRectTriangle, 
			ADETriRectCircuarSegment, ADETriRectPolygonal, 
			AdeTriRectRoomBook};

    public class ADETriRect
    {
        /// <summary>
        /// These are kept in stored units; CalculateFormula divides lengths by scale once and the
        /// area by scale twice.
        /// </summary>
        private double _a=0.0, _b=0.0, _c=0.0, _Area=0.0;
        private ADETriRectAreaType _aType;
        private ADEProfile _Profile=null;
        private string _Formula="";
        private string _Result="";

        /// <summary>
        /// Leaves the fields at their initializers so code in the same assembly can fill them
        /// through the internal setters.
        /// </summary>
        internal ADETriRect()
        {
        }

        public ADETriRect(string XML)
        {
            StringReader sr = new StringReader(XML);
            XPathDocument xp = new XPathDocument(sr);
            XPathNavigator xpn = xp.CreateNavigator();

            // Each node is dereferenced directly, so the XML needs every one of these attributes
            // and child elements.
            _aType = (ADETriRectAreaType)xpn.SelectSingleNode("TriRect/@Kind").ValueAsInt;
            _a = xpn.SelectSingleNode("TriRect/@a").ValueAsDouble;
            _b = xpn.SelectSingleNode("TriRect/@b").ValueAsDouble;
            _c = xpn.SelectSingleNode("TriRect/@c").ValueAsDouble;
            _Area = xpn.SelectSingleNode("TriRect/@Area").ValueAsDouble;
            // The profile receives its complete outer XML, including the Profile element itself.
            _Profile = new ADEProfile(xpn.SelectSingleNode("TriRect/Profile").OuterXml);
            _Formula = xpn.SelectSingleNode("TriRect/Formula").Value;
            _Result = xpn.SelectSingleNode("TriRect/Result").Value;
        }

        public double a
        {
            get
            {
                return _a;
            }
            internal set
            {
                _a = value;
            }
        }

        public double b
        {
            get
            {
                return _b;
            }
            internal set
            {
                _b = value;
            }
        }

        public double c
        {
            get
            {
                return _c;
            }
            internal set
            {
                _c = value;
            }
        }

        public double Area
        {
            get
            {
                return _Area;
            }
            internal set
            {
                _Area = value;
            }
        }

        public ADETriRectAreaType aType
        {
            get
            {
                return _aType;   
            }

            internal set
            {
                _aType = value;
            }
        }

        public ADEProfile Profile
        {
            get
            {
                return _Profile;
            }

            internal set
            {
                _Profile = value;
            }
        }

        public string Formula
        {
            get
            {
                return _Formula;
            }

            internal set
            {
                _Formula = value;
            }
        }

        public string Result
        {
            get
            {
                return _Result;
            }

            internal set
            {
                _Result = value;
            }
        }

        /// <summary>
        /// Area is never recomputed here; the text only explains the stored value. Example: a
        /// rectangle with a 25, b 40, Area 1000 and scale 10 gives "2.50 * 4.00 = 10.00" when nfi
        /// uses two decimals. The divisions are floating point, so a scale of zero yields infinity
        /// rather than an exception.
        /// </summary>
        public void CalculateFormula(NumberFormatInfo nfi, int scale)
        {
            // A Kind outside the switch cases keeps "undefined" and a null Result.
            Formula = "undefined";
            Result = null;
            switch(_aType)
            {
                case ADETriRectAreaType.ADETriRectUndefined:
                case ADETriRectAreaType.ADETriRectPolygonal:
                case ADETriRectAreaType.AdeTriRectRoomBook:
                    // These kinds have no side formula, so only the scaled area is printed, with
                    // plain {0} formatting.
                    Result = string.Format(nfi, "{0}", _Area / scale/scale);
                    break;
                case ADETriRectAreaType.ADETriRectRectangle: // a*b
                    Formula = "a*b";
                    Result = string.Format(nfi, "{0:n} * {1:n} = {2:n}", _a / scale, _b /scale, _Area/scale/scale);
                    break;
                case ADETriRectAreaType.ADETriRectRightTriangle: // a*b/2
                    Formula = "a*b/2";
                    Result = string.Format(nfi, "{0:n} * {1:n} / 2 = {2:n}", _a / scale, _b / scale, _Area/scale/scale);
                    break;
                case ADETriRectAreaType.ADETriRectTriangle:  // sqrt(s*(s-a)*(s-b)*(s-c)), s=(a+b+c)/2
                    // s is the half-perimeter for Heron's formula and is scaled like the sides;
                    // sides 3, 4, 5 at scale 1 give s 6 and area 6.
                    double s = (_b + _a + _c) * 0.5;
                    Formula = "sqrt(s*(s-a)*(s-b)*(s-c)), s=(a+b+c)/2";
                    Result = string.Format(nfi, 
			    "sqrt({3:n} * ({3:n} - {0:n}) * ({3:n} - {1:n}) * ({3:n} - {2:n})) = {4:n}",
                         _a / scale, _b / scale, _c / scale, s / scale, _Area/scale/scale);
                    break;
                case ADETriRectAreaType.ADETriRectCircuarSegment:
                    Formula = "(a*(h-r)+s*r)/2";
                    // The central angle is a/c, so h = c(1 - cos(a/c/2)); for radius 10 and a
                    // quarter arc of about 15.71, h is about 2.93. In the printed text the chord b
                    // fills the formula's a and the arc a fills its s.
                    double h = _c * (1 - System.Math.Cos(_a / _c / 2)); // height of the segment: a = arc, b = chord, c = radius
                    Result = string.Format(nfi, "({1:n} * ({3:n} - {2:n}) + {0:n} * {2:n}) / 2 = {4:n}" , _a / scale, 
			    _b / scale, _c / scale, h/scale, _Area/scale/scale);
                    break;
            }
        }

        /// <summary>
        /// Child order is Formula, Result, Profile; the constructor finds children by path, so this
        /// order is not needed for reading back.
        /// </summary>
        public string ToXML(NumberFormatInfo nfi)
        {
            string retVal = "";

            retVal += string.Format(nfi, "<TriRect Kind=\"{0}\" a=\"{1}\" b=\"{2}\" c=\"{3}\" Area=\"{4}\">", (int)_aType, _a, _b, _c, _Area);
            retVal += "<Formula>" + _Formula + "</Formula>";
            retVal += "<Result>" + _Result + "</Result>";

            retVal += _Profile.ToXML(nfi, false);
            retVal += "</TriRect>";

            return retVal;
        }
    }
}
