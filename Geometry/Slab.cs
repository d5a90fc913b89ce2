/*
 * Marks itself as a slab primitive and serializes as an unattached Slab element holding room
 * links, identifiers, orientation, area, position and inclination.
 */
using System.Xml;

namespace Geometry
{
    public class Slab : Primitive
    {
        public enum SlabPosition
        {
            upper,
            lower
        }

        public Slab()
        {
            this.PrimType = PrimitiveType.Slab;
        }

        public SlabPosition Position
        {
            get;
            set;
        }

        /// <summary>
        /// Maps upper to 0 and every other value to 1. Because upper is the enum's first member, a
        /// slab whose Position was never set reports 0.
        /// </summary>
        public int PositionIndex
        {
            get
            {
                if (this.Position == SlabPosition.upper)
                {
                    return 0;
                }
                else
                {
                    return 1;
                }
            }
        }

        public XmlNode ToXML(XmlDocument doc)
        {
            XmlElement xmlSlab = doc.CreateElement("Slab");
            xmlSlab.SetAttribute("RoomID", this.RoomID.ToString());
            xmlSlab.SetAttribute("NeighborRoomID", this.NeighborRoomID.ToString());
            xmlSlab.SetAttribute("UniqueID", this.UniqueID);
            xmlSlab.SetAttribute("Layer", this.Layer.ToString());
            xmlSlab.SetAttribute("Floor", this.Floor.ToString());
            // Numbers are formatted with ToString under the current culture, so decimal separators
            // in the output follow the machine's settings.
            xmlSlab.SetAttribute("Orientation", this.Orientation.ToString());
            xmlSlab.SetAttribute("OrientationString", this.OrientationString);
            // EnergyArea is written under the BruttoArea attribute name.
            xmlSlab.SetAttribute("BruttoArea", this.EnergyArea.ToString());
            xmlSlab.SetAttribute("Which", this.Position.ToString());
            xmlSlab.SetAttribute("Inclination", this.Inclination.ToString());
            return xmlSlab;
        }
    }
}
