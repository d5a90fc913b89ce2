/*
 * Groups one roof plane's 3D corner points, angle and orientation values, normal and transform
 * vectors, a reference point and a 2D polygon.
 */
using System.Collections.Generic;
using System.Windows;

namespace NorriRio
{
    public struct RoofPlane
    {
        /// <summary>
        /// Copying this struct copies only the list reference, so all copies share the same point
        /// list.
        /// </summary>
        public List<System.Windows.Media.Media3D.Point3D> Points3D;
        public double Angle;
        public double Orientation;
        public System.Windows.Media.Media3D.Vector3D NormalVector;
        public System.Windows.Media.Media3D.Vector3D TransformVector;
        public System.Windows.Media.Media3D.Point3D ReferencePoint;
        public Clipper.ClipperPolygon Polygon2D;
    }
}
