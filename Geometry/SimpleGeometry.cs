/*
 * Gathers angle, planar distance and slope helpers with a routine that triangulates a Clipper
 * polygon through Poly2Tri. Each resulting triangle is mapped into 3D by a matrix built from two
 * direction vectors and an origin. Set2DBaseLine derives a room area item's 2D base line from its
 * polygon extents along VectorB. The Globals instance is used only to report triangulation
 * failures.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Media.Media3D;
using Clipper;
using Poly2Tri;
using GeometryDB;
using NorriRio;

namespace Geometry
{
    /// <summary>
    /// Contains some very often used methods
    /// </summary>
    public class SimpleGeometry
    {
        private NorriRio.Globals _globals;

        public SimpleGeometry(NorriRio.Globals glob)
        {
            _globals = glob;
        }

        /// <summary>
        /// Converts radians to degree
        /// </summary>
        public double RadToDeg(double radians)
        {
            return radians * 180.0 / Math.PI;
        }

        /// <summary>
        /// Converts degree to radians
        /// </summary>
        public double DegToRad(double deg)
        {
            return deg * Math.PI / 180.0;
        }


        /// <summary>
        /// Planar distance that ignores Z: (0,0,0) to (3,4,10) gives 5.
        /// </summary>
        public double LengthOfLine(Point3D p1, Point3D p2)
        {
            double x = (p2.X - p1.X);
            double y = (p2.Y - p1.Y);
            return Math.Sqrt(Math.Pow(x, 2.0) + Math.Pow(y, 2.0));
        }

        /// <summary>
        /// Uses only X and Y. The result lies between -180 and 180 degrees, so (0,-1) gives -90,
        /// unlike the 0–360 range of GetSlopeDegree.
        /// </summary>
        public double DirectionOfVector(Vector3D v)
        {
            double direction = Math.Atan2(v.Y, v.X);  // between -pi and pi 
            return RadToDeg(direction);
        }

        public double DirectionOfLine(Point3D p1, Point3D p2)
        {
            double x = (p2.X - p1.X);
            double y = (p2.Y - p1.Y);
            return DirectionOfVector(new Vector3D(x, y, 0.0));
        }

        /// <summary>
        /// Both X and Y must differ by less than 1/precision, so precision 1000 treats points
        /// within 0.001 as equal. Z is ignored. A precision of 0 makes epsilon infinite, so any two
        /// finite points count as the same.
        /// </summary>
        public bool IsSamePoint2D(Point3D p1, Point3D p2, double precision)
        {
            double epsilon = 1.0 / precision;
            if (Math.Abs(p1.X - p2.X) < epsilon && Math.Abs(p1.Y - p2.Y) < epsilon)
                return true;
            return false;
        }

        public double GetSlope(double x1, double y1, double x2, double y2)
        {
            double dx = x2 - x1;
            double dy = y2 - y1;
            double delta = 0.0;

            // A vertical line gets dx = 1e-16 instead of dividing by zero. For example,
            // (0,0)-(0,1) yields a slope of 1e16, and two identical points yield 0.
            if (dx == 0.0)
                dx = 1.0e-16;
            if (dx != 0.0)
                delta = dy / dx;
            return delta;
        }

        public double GetSlopeDegree(double x1, double y1, double x2, double y2)
        {
            double dx = x2 - x1;
            double dy = y2 - y1;
            double delta = 0.0;
            if (dx == 0.0)
                dx = 1.0e-16;
            if (dx != 0.0)
                delta = dy / dx;

            // Folds the slope into a 0–90 degree magnitude, then places it by the signs of dx and
            // dy into 0–360, counterclockwise from +X. For (0,0)-(-1,-1) the magnitude is 45 and
            // both signs are negative, giving 225. A downward vertical line keeps dx at +1e-16 and
            // gives 270.
            delta = Math.Abs(Math.Atan(delta) * RadToDeg(1.0));

            if ((dx >= 0) && (dy >= 0)) delta += 0.0;
            if ((dx >= 0) && (dy < 0)) delta = 360 - delta;
            if ((dx < 0) && (dy < 0)) delta = 180 + delta;
            if ((dx < 0) && (dy >= 0))
                delta = 180 - delta;

            return delta;
        }

        /// <summary>
        /// Each polygon from ToPolygonArray is triangulated and every triangle's 2D vertices are
        /// mapped to 3D. The result holds one three-point Point3DCollection per triangle. A polygon
        /// whose triangulation throws is logged and skipped, and the remaining polygons are still
        /// processed.
        /// </summary>
        public ArrayList Triangulate(ClipperPolygon poly, Vector3D vX, Vector3D vY, Point3D ptOrigin)
        {
            ArrayList polygons = new ArrayList();

            double Ax = vX.X; double Ay = vX.Y; double Az = vX.Z;
            double Bx = vY.X; double By = vY.Y; double Bz = vY.Z;
            double Ox = ptOrigin.X; double Oy = ptOrigin.Y; double Oz = ptOrigin.Z;

            // WPF multiplies row vectors by this matrix, so local x maps along vY, local y along
            // vX × vY, and the origin is added. Local z would map along vX, but triangle points
            // have z 0. Example: with vX (0,0,1) and vY (1,0,0), the cross product is (0,1,0), so
            // point (2,3) lands at ptOrigin + (2,3,0).
            Matrix3D TransMat = new Matrix3D(
                Bx, By, Bz, 0.0,
                Ay * Bz - Az * By, Az * Bx - Ax * Bz, Ax * By - Ay * Bx, 0.0,
                Ax, Ay, Az, 0.0,
                Ox, Oy, Oz, 1.0);

            ArrayList polys = poly.ToPolygonArray();
            foreach (Polygon p in polys)
            {
                // A null entry ends the whole call with null, discarding triangles already
                // collected from earlier polygons.
                if (p == null)
                    return null;

                try
                {
                    // Fills p.Triangles. An exception from this call or from reading the triangles
                    // is caught per polygon below.
                    P2T.Triangulate(p);
                    IList<DelaunayTriangle> triangles = p.Triangles;
                    foreach (DelaunayTriangle triangle in triangles)
                    {
                        Point3DCollection pFlache = new Point3DCollection();
                        Point3D tP = new Point3D((triangle.Points[0]).X, (triangle.Points[0]).Y, 0.0);
                        pFlache.Add(TransMat.Transform(tP));
                        tP = new Point3D((triangle.Points[1]).X, (triangle.Points[1]).Y, 0.0);
                        pFlache.Add(TransMat.Transform(tP));
                        tP = new Point3D((triangle.Points[2]).X, (triangle.Points[2]).Y, 0.0);
                        pFlache.Add(TransMat.Transform(tP));
                        polygons.Add(pFlache);
                    }
                }
                catch (Exception exc)
                {
                    _globals.SendTraceMsg("Triangulation error!: " + exc.Message);
                    _globals.SendTraceMsg("Offending Polygon: " + p.ToString());
                }
            }
            return polygons;
        }

        /// <summary>
        /// Projects the polygon's left and right extents along the normalized VectorB from Origin
        /// to get the 2D start and end points. It then builds BasePolygon2D with VectorA and stores
        /// the base length. Example: Origin (10,0), VectorB (0,2), left 1 and right 4 give start
        /// (10,1), end (10,4) and length 3.
        /// </summary>
        public void Set2DBaseLine(ref RoomAreaItem rItem)
        {
            IntRect rect = rItem.ClipperPolygon.Extents;

            Vector theVector = new Vector(rItem.VectorB.X, rItem.VectorB.Y);

            theVector.Normalize();

            rItem.StartPoint2D = new Point3D(rItem.Origin.X + rect.left * theVector.X,
                rItem.Origin.Y + rect.left * theVector.Y, 0.0);
            rItem.EndPoint2D = new Point3D(rItem.Origin.X + rect.right * theVector.X,
                rItem.Origin.Y + rect.right * theVector.Y, 0.0);

            //baseline
            rItem.BasePolygon2D = new ClipperPolygon(rItem.StartPoint2D.X, rItem.StartPoint2D.Y, rItem.EndPoint2D.X, rItem.EndPoint2D.Y, rItem.VectorA.X, rItem.VectorA.Y);

            rItem.Length2DBase = LengthOfLine(rItem.StartPoint2D, rItem.EndPoint2D);
        }

        /// <summary>
        /// Builds the transformation from the unit vectors vX and vY and an offset; returns an empty Point3D Collection
        /// </summary>
        public Point3DCollection GeometryTo3D(ClipperPolygon poly, Vector3D vX, Vector3D vY, Point3D p0)
        {
            Point3DCollection p3d = new Point3DCollection();

            double x = vX.X; double y = vX.Y; double z = vX.Z;
            double a = vY.X; double b = vY.Y; double c = vY.Z;
            double r = p0.X; double s = p0.Y; double t = p0.Z;


            Matrix3D TransMat = new Matrix3D(
                a, b, c, 0.0,
                y * c - z * b, z * a - x * c, x * b - y * a, 0.0,
                x, y, z, 0.0,
                r, s, t, 1.0);

            return p3d;
        }
    }
}
