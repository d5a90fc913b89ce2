/*
 * A named text parameter with a description, written to XML as a UserParam element.
 */
using System.Xml;

namespace Geometry
{
    public class UserParameter
    {
        public UserParameter()
        {
        }

        public string Name { get; set; }
        public string Description { get; set; }
        public string Value { get; set; }

        /// <summary>
        /// Name is exported under the attribute Code. Value is already a string, so no number
        /// formatting happens here.
        /// </summary>
        public XmlNode ToXML(XmlDocument doc)
        {
            XmlElement uNode = doc.CreateElement("UserParam");
            uNode.SetAttribute("Code", this.Name);
            uNode.SetAttribute("Description", this.Description);
            uNode.SetAttribute("Value", this.Value);
            return uNode;
        }
    }
}
