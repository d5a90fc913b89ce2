namespace Geometry
{
    using System.Windows.Media.Media3D;
    using System.Drawing.Drawing2D;
    using System.Xml;

    /// <summary>
    /// Dach
    /// </summary>
    public class RoofPlane : Primitive
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="RoofPlane"/> class.
        /// </summary>
        public RoofPlane()
        {
            this.PrimType = Primitive.PrimitiveType.RoofPlane;
        }
        /// <summary>
        /// Gibt oder setzt die Richtung an
        /// </summary>
        public double Direction { get; set; }
        /// <summary>
        /// Gibt den Basispfad an
        /// </summary>
        public GraphicsPath BasePath { get; set; }
        /// <summary>
        /// Gibt das Dach im ECO-XML Format zurück
        /// </summary>
        /// <param name="doc">Das XML-Document</param>
        /// <returns>XmlNode</returns>
        public XmlNode ToXML(XmlDocument doc)
        {
            XmlElement root = doc.CreateElement("Roof");
            root.SetAttribute("RoomID", RoomID.ToString());
            root.SetAttribute("UniqueID", UniqueID);
            root.SetAttribute("Layer", Layer.ToString());
            root.SetAttribute("Floor", Floor.ToString());
            root.SetAttribute("Orientation", Orientation.ToString());
            root.SetAttribute("OrientationString", OrientationString);            
            root.SetAttribute("BruttoArea", EnergyArea.ToString());
            root.SetAttribute("Inclination", Inclination.ToString());
            return root;
        }
    }
}
