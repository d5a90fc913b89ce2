namespace Geometry
{
    using System;
    using Clipper;
    using System.Windows.Media.Media3D;

    /// <summary>
    /// Beschreibt die Nutzflächeninformation mit Begrenzungsflächen
    /// </summary>
    public class RoomAreaItem
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="RoomAreaItem"/> class.
        /// </summary>
        public RoomAreaItem()
        {
        }
        public Point3DCollection Points { get; set; }
        public ADEWrapper.ADEProfile ADEProfile { get; set; }
        public ClipperPolygon ClipperPolygon { get; set; }
        public ClipperPolygon BasePolygon2D { get; set; }

        /// <summary>
        /// Gibt das ADEProfile im String-Format zurück
        /// </summary>
        public string ADEProfileString { get; set; }
        /// <summary>
        /// Gibt den Nutzflächenindex an
        /// </summary>
        public int Index { get; set; }
        /// <summary>
        /// Gibt die Nutzfläche an
        /// </summary>
        public double Area { get; set; }
        /// <summary>
        /// Gibt den Startpunkt der Nutzfläche an
        /// </summary>
        public Point3D Origin { get; set; }
        /// <summary>
        /// Gibt Vektor a
        /// </summary>
        public Vector3D VectorA { get; set; }
        /// <summary>
        /// Gibt Vektor b
        /// </summary>
        public Vector3D VectorB { get; set; }
        /// <summary>
        /// Gibt Vektor c (normale Richtung)
        /// </summary>
        public Vector3D VectorC { get; set; }
        /// <summary>
        /// Gibt die Normalrichtung der Nutzfläche an
        /// </summary>
        public double NormalDirection { get; set; }
        public double Inclination { get; set; }
        public double DiffToNextDirection { get; set; }
        public int WallIndex { get; set; }
        /// <summary>
        /// Gibt den Startpunkt der Nutzfläche in 2d an
        /// </summary>
        public Point3D StartPoint2D { get; set; }
        /// <summary>
        /// Gibt den Endpunkt der Nutzfläche in 2d an
        /// </summary>
        public Point3D EndPoint2D { get; set; }
        /// <summary>
        /// Gibt dei Länge 2D an
        /// </summary>
        public double Length2DBase { get; set; }
    }
}
