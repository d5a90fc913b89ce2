/*
 * Describes one wall layer by its width, heights and two lengths, and can write itself out as a
 * Laminate XML element.
 */
using System;

using System.Xml;

namespace Geometry
{
    public class Laminate
    {
        public Laminate()
        {
        }

        public int Index { get; set; }
        public double Width { get; set; }
        public double Height { get; set; }
        public double BaseHeight { get; set; }
        public double Length1 { get; set; } //AB
        public double Length2 { get; set; } //CD
        public string Name { get; set; }


        /// <summary>
        /// Writes only Name, Index (as ID) and Width; the heights and lengths are left out.
        /// Width.ToString() follows the current culture, so the decimal separator depends on
        /// machine settings.
        /// </summary>
        public XmlNode ToXML(XmlDocument doc)
        {
            XmlElement lamNode = doc.CreateElement("Laminate");
            lamNode.SetAttribute("Name", this.Name);
            lamNode.SetAttribute("ID",this.Index.ToString());
            lamNode.SetAttribute("Width", this.Width.ToString());
            return lamNode;
        }
    }
}
