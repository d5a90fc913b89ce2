/*
 * Builds sloped roof planes over a building outline with a straight skeleton and measures the
 * volume they enclose with the base. SetBaseShape turns the shape's first contour into a closed
 * edge loop and gives each edge a slope derived from the shape's roof angles.
 * RecalculateRoofPlanes runs the skeleton on that loop and caches the result in _SkelOutput.
 * GetRoofPlanes reads the cached faces and derives, for each face, its 3D points, a local axis
 * frame and a flattened 2D polygon. SetBaseShape must run first, and the skeleton must be computed
 * (directly or through recalcRoof) before planes or volume can be read.
 */
using java.util;
using javax.vecmath;
using straightskeleton;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Runtime.InteropServices.ComTypes;
using System.Windows;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using utils;


namespace NorriRio
{
    public class Roof

    {

        private Shape _BaseShape;
        /// <summary>
        /// Edge angles in radians, one per loop edge in loop order, kept so UpdateAngles can
        /// restore the edges' machines.
        /// </summary>
        private List<double> _BaseAngles;
        private Loop _RoofLoop;
        /// <summary>
        /// Last skeleton result. It is null before the first RecalculateRoofPlanes and after a
        /// failed one, which makes GetRoofPlanes return null.
        /// </summary>
        private Output _SkelOutput;

        /// <summary>
        /// Leaves all state null, so SetBaseShape must be called before any other member is used.
        /// </summary>
        public Roof()
        {

        }

        public Roof( Shape BaseShape)

        {
            SetBaseShape(BaseShape);
        }


        /// <summary>
        /// Generiert Dachflächen
        /// </summary>
        /// <param name="BaseShape"></param>
        internal void SetBaseShape( Shape BaseShape)
        {
            // A null shape is ignored and keeps the previous shape, loop and angles.
            if (BaseShape == null)
                return;

            _BaseShape = BaseShape;
            _BaseAngles = new List<double>();

            // Loop erstellen
            _RoofLoop = ConvertShapeToLoop(_BaseShape);
            // Winkel übertragen
            int i = 0;
            foreach ( straightskeleton.Edge edge in _RoofLoop)
            {
                // Stores 90 minus the pitch, converted to radians; a 30° pitch gives (90-30)·π/180
                // = π/3. RoofAngles[i] goes to the edge that starts at contour point i, so the
                // list needs at least one entry per point.
                double angle = (90.0 - _BaseShape.RoofAngles[i]) * Math.PI / 180.0;
                edge.machine = new straightskeleton.Machine(angle);        // bei Erstzuweisung 
                _BaseAngles.Add(angle);
                i++;
            }
        }

        /// <summary>
        /// Aktualisiert Dachwinkel
        /// </summary>
        internal void UpdateAngles()
        {
            // Relies on _RoofLoop and _BaseAngles having been filled together by SetBaseShape in
            // the same edge order.
            int i = 0;
            foreach (straightskeleton.Edge edge in _RoofLoop)
            {
                edge.machine = new straightskeleton.Machine(_BaseAngles[i]);        // wieder zurücksetzen!   
                i++;
            }
        }

        /// <summary>
        /// Erzeugt die einzelnen Dachflächen
        /// </summary>
        public void RecalculateRoofPlanes()
        {
            // The skeleton takes a list of loops, and only the single outer loop is passed.
            LoopL ll = new LoopL();
            ll.add(_RoofLoop);
            straightskeleton.Skeleton skel;
            // Any exception from the skeleton is swallowed and leaves _SkelOutput null, so
            // failures show up only as a null result from GetRoofPlanes.
            try
            {
                skel = new straightskeleton.Skeleton(ll, true);
                skel.skeleton();
                _SkelOutput = skel.output;
            }
            catch
            {
                _SkelOutput = null;
            }

        }

        /// <summary>
        /// Without recalcRoof the cached output is reused, so the first call needs recalcRoof=true
        /// or a prior RecalculateRoofPlanes.
        /// </summary>
        public List<RoofPlane> GetRoofPlanes(bool recalcRoof=false)
        {
            if (recalcRoof)
                RecalculateRoofPlanes();

            // Erzeugen des 3D-Netzes (fehlschlag bei Dachwinkel 89°) 
            if (_SkelOutput == null)
            {
              
                return null;
            }
            List< RoofPlane> planeList = new List< RoofPlane > ();
            // Dachgrundlage
            // Erzeugung des Netzes
            Iterator iter = _SkelOutput.faces.values().iterator();
            while (iter.hasNext())
            {
                straightskeleton.Output.Face face = (straightskeleton.Output.Face)iter.next();
                RoofPlane plane = new RoofPlane();
                // Pfad auf Polygon2D abbilden
                plane.Points3D = GetFacePoints(face);
                // Faces whose points could not be read are left out of the result.
                if (plane.Points3D.Count == 0)
                    continue;
                // The start of the face's edge becomes the plane's origin, and the edge direction
                // becomes its X axis.
                plane.ReferencePoint = GetReferencePoint(face);
                plane.NormalVector = GetNormalVector(face);
                // Drops the normal's vertical part so the orientation is the direction the slope
                // faces in the XY plane; a normal of (0,-0.5,0.87) gives (0,-1,0) and -90°.
                Vector3D vec = new Vector3D(plane.NormalVector.X, plane.NormalVector.Y, 0);
                vec.Normalize();
                plane.Orientation = DirectionOfVector(vec);    // Ausrichtung der PGA
                plane.TransformVector = GetTransformVector(face);
                // Reverses the conversion in SetBaseShape: an edge angle of π/3 gives 90-60 = 30
                // degrees.
                plane.Angle = 90 - (face.edge.getAngle() * 180 / Math.PI);
                // PolygonShape erzeugen
                CalcPolygon2D(ref plane);
                planeList.Add(plane);
            }
            // Output in PolygonShape wandeln unter Hinzufügen der neuen Referenzierungsparameter
            return planeList;
        }

        /// <summary>
        /// Bildet das 3D-Rechteck auf eine 2D-Koordinatensystem
        /// </summary>
        /// <param name="plane"></param>
        internal void CalcPolygon2D(ref RoofPlane plane)
        {
            // Berechnungsprinzip: 
            // Punkt_3D = Seitenvektor1 * --> X-Achse im 2D
            //            Seitenvektor2 * --> Z-Achse im 2D
            //            Normalenvektor * --> Y(Höhenachse) im 2D
            // Transformation auf eine Ursprungsnormalenebene ist damit vonnöten:
            // d.h.  Verschiebung+Rotation des 3D-Objektes in den Ursprung 
            //       senkrecht daraus Projektion in die XY-Ebene

            Vector3D normalVec = plane.NormalVector;
            Vector3D transformVec = plane.TransformVector;
            // The reference point is the origin, so m1 has no translation.
            Point3D referencePt = new Point3D(0, 0, 0);


            // The rows of m1 are T, N×T and N. In WPF's row-vector convention the transpose m2
            // maps a world point onto these axes: X along the face edge, Y along N×T and Z along
            // N. T is a unit vector lying in the face, so with a unit N this is a pure rotation.
            double N1 = normalVec.X;
            double N2 = normalVec.Y;
            double N3 = normalVec.Z;
            double T1 = transformVec.X;
            double T2 = transformVec.Y;
            double T3 = transformVec.Z;
            double RP1 = referencePt.X;
            double RP2 = referencePt.Y;
            double RP3 = referencePt.Z;

            // Erzeugung der 3D-Transformationsmatrix
            Matrix3D m1 = new Matrix3D(
                T1, T2, T3, 0,
                N2 * T3 - N3 * T2, N3 * T1 - N1 * T3, N1 * T2 - N2 * T1, 0,
                N1, N2, N3, 0,
                RP1, RP2, RP3, 1);
            Matrix3D m2 = TransposeMatrix(m1);        // transponieren
            // Transformation
            Clipper.ClipperPolygon poly0 = new Clipper.ClipperPolygon();
            List<Clipper.IntPoint> pt2D = new List<Clipper.IntPoint>();
            foreach (Point3D pt in plane.Points3D)
            {
                Point3D pt3 = m2.Transform(pt);         // Transformation != 0
                // Betebenenhöhe entfernen
                pt2D.Add(poly0.IntPointFromDouble(pt3.X, pt3.Y));
            }
            // All points go into one contour in face-point order.
            poly0.PolyPoly.Add(pt2D);
            // Verschieben in den Ursprung
            Point3D origin = m2.Transform(plane.ReferencePoint);
            // Shifts the polygon so the face edge's start becomes the 2D origin, matching the
            // reference point GetVolume passes to Triangulate.
            poly0.Translate(-origin.X, -origin.Y);

            plane.Polygon2D = poly0;
        }

        internal Vector3D GetNormalVector(Output.Face face)
        {
            // Takes the normal from the linear form of the face's edge; CalcPolygon2D uses it as
            // the Z axis.
            LinearForm3D lf3 = face.edge.linearForm;
            Vector3d normVec = lf3.createNormalVector();
            return new Vector3D(normVec.x, normVec.y, normVec.z);
        }

        internal Vector3D GetTransformVector( Output.Face face)
        {
            // Forms the unit vector from the edge's start to its end; a start of (0,0,0) and an
            // end of (4,3,0) give (0.8,0.6,0).
            double Tx = face.edge.end.x - face.edge.start.x;
            double Ty = face.edge.end.y - face.edge.start.y;
            double Tz = face.edge.end.z - face.edge.start.z;
            Vector3D transVec = new Vector3D(Tx, Ty, Tz);
            transVec.Normalize();
            return transVec;
        }


        internal Point3D GetReferencePoint(Output.Face face)
        {
            straightskeleton.Edge edge = face.edge;
            return new Point3D(edge.start.x, edge.start.y, edge.start.z);
        }

        /// <summary>
        /// Flattens every loop of the face's point set into one list in iteration order, so the
        /// points of later loops follow those of the first.
        /// </summary>
        internal System.Collections.Generic.List<System.Windows.Media.Media3D.Point3D> GetFacePoints(Output.Face face)
        {
            System.Collections.Generic.List<System.Windows.Media.Media3D.Point3D> points =
                new System.Collections.Generic.List<System.Windows.Media.Media3D.Point3D>();
            // Any failure while reading stops the copy and returns the points gathered so far,
            // which may be none.
            try
            {
                Iterator loopL = face.points.iterator();
                while (loopL.hasNext())
                {
                    Loop loop = (Loop)loopL.next();
                    Iterator ptsLoop = loop.iterator();
                    while (ptsLoop.hasNext())
                    {
                        Point3d pt = (Point3d)ptsLoop.next();
                        points.Add(new System.Windows.Media.Media3D.Point3D(pt.x, pt.y, pt.z));
                    }
                }
            }
            catch
            {
            }
            return points;
        }

        /// <summary>
        /// Wandelt die Dachpolygone in ein Loop zur Skelettberechnung
        /// </summary>
        /// <param name="shape"></param>
        /// <returns></returns>
        private Loop ConvertShapeToLoop( Shape shape)
        {
            Loop loop = new Loop();

            // Only the first contour is used and all heights are set to 0; n points give n edges,
            // the last one closing back to the first point.
            Clipper.ClipperPolygon poly0 = shape.Polygon;

            straightskeleton.Corner c0 = new straightskeleton.Corner(poly0.GetPoint3D(0, 0).X, poly0.GetPoint3D(0, 0).Y, 0);
            straightskeleton.Corner cx = c0;
            for (int i = 1; i < poly0.PolyPoly[0].Count; i++)
            {
                straightskeleton.Corner ci = new straightskeleton.Corner(poly0.GetPoint3D(0, i).X, poly0.GetPoint3D(0, i).Y, 0);
                straightskeleton.Edge ei = new straightskeleton.Edge(cx, ci);
                loop.append(ei);
                cx = ci;
            }
            // setzen
            straightskeleton.Edge ex = new straightskeleton.Edge(cx, c0);
            // The closing edge ends at the same Corner object c0 that the first edge starts with,
            // so consecutive edges share corners.
            loop.append(ex);

            return loop;
        }

        /// <summary>
        /// Transponiert die Matrix - für Rückkonversion
        /// </summary>
        /// <param name="m1"></param>
        /// <returns></returns>
        private Matrix3D TransposeMatrix(Matrix3D m1)
        {
            // Swaps each M_ij with M_ji, treating the offset row as row 4; for the matrices from
            // CalcPolygon2D the offsets stay zero.
            Matrix3D m2 = new Matrix3D()
            {
                M11 = m1.M11, M21 = m1.M12, M31 = m1.M13, OffsetX = m1.M14,
                M12 = m1.M21, M22 = m1.M22, M32 = m1.M23, OffsetY = m1.M24,
                M13 = m1.M31, M23 = m1.M32, M33 = m1.M33, OffsetZ = m1.M34,
                M14 = m1.OffsetX, M24 = m1.OffsetY, M34 = m1.OffsetZ, M44 = m1.M44
            }; ;
            return m2;
        }

        /// <summary>
        /// Ermittelt Richtung im 360°-Umfang
        /// </summary>
        /// <param name="v"></param>
        /// <returns></returns>
        private double DirectionOfVector(Vector3D v)
        {
            // Atan2 gives results from -180° to 180°: (1,0) gives 0, (0,1) gives 90 and (-1,0)
            // gives 180.
            double angle = Math.Atan2(v.Y, v.X);
            return angle * 180 / Math.PI;
        }


        /// <summary>
        /// Ermittlung des Volumen des Daches
        /// </summary>
        /// <returns></returns>
        public double GetVolume(bool recalcRoof = false)
        {
            // Treats the base triangles (built with a downward normal) and all roof-plane
            // triangles as one closed surface and sums signed tetrahedron volumes against a common
            // apex. The sum equals the enclosed volume only when all triangles are oriented
            // consistently. If GetRoofPlanes returns null, the foreach throws.
            double dVolume = 0;
            List< Point3DCollection> pointCollList = new List< Point3DCollection> ();
            System.Collections.ArrayList triSet = _BaseShape.Polygon.Triangulate(new Vector3D (0,0,-1), new Vector3D(1, 0, 0), new Point3D(0,0,0));
            foreach ( Point3DCollection ptc in triSet)
                pointCollList.Add(ptc);
            // TriangleUnion bilden
            foreach ( RoofPlane plane in GetRoofPlanes(recalcRoof))
            {
                System.Collections.ArrayList triSet2 = plane.Polygon2D.Triangulate( plane.NormalVector, plane.TransformVector, plane.ReferencePoint); 
                foreach ( Point3DCollection ptc in triSet2)
                    pointCollList.Add(ptc);
            }
            // Volumenberechnung aller Dreiecke
            Point3D ptt = pointCollList[0][0];
            foreach (Point3DCollection ptc in pointCollList)
            {
                Vector3D cp0 = new Vector3D(
                        ptc[0].X - ptt.X, 
                        ptc[0].Y - ptt.Y, 
                        ptc[0].Z - ptt.Z);
                Vector3D cp1 = new Vector3D(
                        ptc[1].X - ptt.X,
                        ptc[1].Y - ptt.Y,
                        ptc[1].Z - ptt.Z);
                Vector3D cp2 = new Vector3D(
                        ptc[2].X - ptt.X,
                        ptc[2].Y - ptt.Y,
                        ptc[2].Z - ptt.Z);
                dVolume += SignedVolumeOfTriangle(cp0, cp1, cp2);
            }

            return dVolume;
        }

        /// <summary>
        /// Returns det[p1; p2; p3]/6, that is p1·(p2×p3)/6, the signed volume of the tetrahedron
        /// with the origin. For (1,0,0), (0,1,0), (0,0,1), dzyx is 1 and every other product is 0,
        /// giving 1/6.
        /// </summary>
        private double SignedVolumeOfTriangle (Vector3D p1, Vector3D p2, Vector3D p3)
        {
            // Bilden der Determinante mittels Sarrus:
            double dxyz = p3.X * p2.Y * p1.Z;
            double dyxz = p2.X * p3.Y * p1.Z;
            double dxzy = p3.X * p1.Y * p2.Z;
            double dzxy = p1.X * p3.Y * p2.Z;
            double dyxz1 = p2.X * p1.Y * p3.Z;
            double dzyx = p1.X * p2.Y * p3.Z;
            return (1.0 / 6.0) * ((-dxyz + dyxz + dxzy -dzxy - dyxz1 + dzyx));
        } 




    }
}
