/*
 * Names a group of primitives of one PrimitiveType. The name and type are fixed at construction
 * and are written as the Name and Type attributes of an unattached Set element.
 */
using System;

using System.Xml;

namespace Geometry
{
    public class PrimitiveSet
    {
        // Constructor
        public PrimitiveSet(string setName, Primitive.PrimitiveType setType)
        {
            this.mSetName = setName;
            this.mSetType = setType;
        }

        public string SetName
        {
            get { return mSetName; }
        }

        public Primitive.PrimitiveType SetType
        {
            get { return mSetType; }
        }

        public XmlNode ToXML(XmlDocument doc)
        {
            XmlNode xmlSet = doc.CreateElement("Set");

            XmlAttribute attrName = doc.CreateAttribute("Name");
            attrName.Value = mSetName;
            xmlSet.Attributes.Append(attrName);

            attrName = doc.CreateAttribute("Type");
            // The enum is written by its member name, for example Wall, not by its numeric value.
            attrName.Value = mSetType.ToString();
            xmlSet.Attributes.Append(attrName);

            return xmlSet;
        }


        string mSetName;
        Primitive.PrimitiveType mSetType;
    }
}
