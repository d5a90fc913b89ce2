/*
 * Holds a named layer's color and status and turns it into an XML element. The caller creates the
 * XmlDocument and must insert the returned node itself, since CreateElement only makes a node
 * owned by that document without attaching it.
 */
using System;

using System.Xml;
using System.Drawing;

namespace Geometry
{
    public class Layer
    {
        // Constructor
        public Layer(string layerName)
        {
            this.Name = layerName;
        }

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

        public Color Color
        {
            get;
            set;
        }

        public LayerStatus Status
        {
            get;
            set;
        }

        /// <summary>
        /// Writes Name, Color and Status as attributes. Index is not written, and Color is stored
        /// as the struct's own ToString text.
        /// </summary>
        public XmlNode ToXML(XmlDocument doc)
        {
            XmlNode xmlLayer = doc.CreateElement("Layer");

            XmlAttribute attrName = doc.CreateAttribute("Name");
            attrName.Value = Name;
            xmlLayer.Attributes.Append(attrName);

            attrName = doc.CreateAttribute("Color");
            attrName.Value = Color.ToString();
            xmlLayer.Attributes.Append(attrName);

            attrName = doc.CreateAttribute("Status");
            attrName.Value = Status.ToString();
            xmlLayer.Attributes.Append(attrName);


            return xmlLayer;
        }
    }
}
