/*
 * Names a zone with a numeric index and writes both as the Name and Index attributes of an
 * unattached Zone element, which the caller inserts into the document.
 */
using System;
using System.Xml;


namespace Geometry
{
    public class Zone
    {

        public string Name
        {
            get;
            set;
        }

        public int Index
        {
            get;
            set;
        }

        public XmlNode ToXML(XmlDocument doc)
        {
            XmlNode xmlLayer = doc.CreateElement("Zone");

            XmlAttribute attrName = doc.CreateAttribute("Name");
            attrName.Value = Name;
            xmlLayer.Attributes.Append(attrName);

            attrName = doc.CreateAttribute("Index");
            attrName.Value = Index.ToString();
            xmlLayer.Attributes.Append(attrName);

            return xmlLayer;
        }
    }
}
