/*
 * Provides point and plane math for the profile classes: planar distance and direction, mapping
 * points between a plane's 2-D coordinates and a frontal 3-D frame with Media3D matrices, and
 * turning runs of short lines back into circular arcs. ToFrontal and FromFrontal share PlaneMatrix
 * and RotationMatrix, and both keep only X and Y of the 3-D result.
 */
using System;
using System.Collections;
using System.Windows.Media.Media3D;

namespace ADEWrapper
{
    // plane and point helpers of the profile classes
    internal static class GeometryHelpers
    {
        // distance of two points
        internal static double Distance(ADEPoint a, ADEPoint b)
        {
            // Z is ignored.
            double dx = b.X - a.X;
            double dy = b.Y - a.Y;
            return Math.Sqrt(dx * dx + dy * dy);
        }

        // direction of b seen from a, degrees 0..360
        internal static double Direction(ADEPoint a, ADEPoint b)
        {
            double angle = Math.Atan2(b.Y - a.Y, b.X - a.X) * 180.0 / Math.PI;
            // Atan2 returns −180..180, so negative values are shifted: a direction of −45 becomes
            // 315; equal points give 0.
            return angle < 0 ? angle + 360.0 : angle;
        }

        // point of a profile in the plane (v1, v2, origin r) to the frontal frame: 3-D = x*v2 + y*(v1 x v2) + r, rotated about v2 by inclination
        internal static ADEPoint ToFrontal(ADEPoint p, ValueType v1, ValueType v2, ValueType r, double inclination)
        {
            // Unboxing throws if the boxed value is not of the expected struct type.
            Vector3D a = (Vector3D)v1;
            Vector3D b = (Vector3D)v2;
            Point3D o = (Point3D)r;
            // As a row vector, (x, y, 0) maps to x*v2 + y*(v1 × v2).
            Point3D q = PlaneMatrix(a, b).Transform(new Point3D(p.X, p.Y, 0));
            // The origin is added before the rotation, so the rotation turns about an axis along
            // v2 through the world origin.
            q = RotationMatrix(b, inclination).Transform(new Point3D(q.X + o.X, q.Y + o.Y, q.Z + o.Z));
            return new ADEPoint(q.X, q.Y);
        }

        // frontal frame back to the plane: rotate about v2 by inclination, subtract r, transposed plane matrix (callers pass the negated inclination)
        internal static ADEPoint FromFrontal(ADEPoint p, ValueType v1, ValueType v2, ValueType r, double inclination)
        {
            Vector3D a = (Vector3D)v1;
            Vector3D b = (Vector3D)v2;
            Point3D o = (Point3D)r;
            // The input point is taken at z = 0.
            Point3D q = RotationMatrix(b, inclination).Transform(new Point3D(p.X, p.Y, 0));
            Matrix3D m = PlaneMatrix(a, b);
            // The transpose undoes PlaneMatrix only when v1 and v2 are unit length and
            // perpendicular.
            Matrix3D t = new Matrix3D(m.M11, m.M21, m.M31, 0, m.M12, m.M22, m.M32, 0, m.M13, m.M23, m.M33, 0, 0, 0, 0, 1);
            q = t.Transform(new Point3D(q.X - o.X, q.Y - o.Y, q.Z - o.Z));
            return new ADEPoint(q.X, q.Y);
        }

        // runs of at least three short lines whose points lie on one circle become circular arcs
        internal static ArrayList LinesToArcs(ArrayList prims)
        {
            ArrayList result = new ArrayList();
            int i = 0;
            while (i < prims.Count)
            {
                int end = i;
                ADEVirPrim first = (ADEVirPrim)prims[i];
                // A circle needs three points, so two joined lines are the least that can start a
                // run.
                if (first._type == ADEVirPrimType.ADELine && i + 1 < prims.Count)
                {
                    ADEVirPrim second = (ADEVirPrim)prims[i + 1];
                    if (second._type == ADEVirPrimType.ADELine && Distance(first._p2, second._p1) < 1e-6)
                    {
                        ADEVirPrim circle = new ADEVirPrim();
                        // Collinear points define no circle, so no arc is built from them.
                        if (!IsCollinear(first._p1, first._p2, second._p2))
                            circle.CreateCircArc(first._p1, first._p2, second._p2);
                        //short lines: each less than half the radius
                        if (circle._r > 0 && first.GetLength() < circle._r / 2 && second.GetLength() < circle._r / 2)
                        {
                            // Tolerance is 0.1 % of the radius but at least 1e-6: r = 500 allows
                            // 0.5.
                            double tolerance = Math.Max(1e-6, circle._r * 1e-3);
                            end = i + 1;
                            while (end + 1 < prims.Count)
                            {
                                ADEVirPrim next = (ADEVirPrim)prims[end + 1];
                                // The run stops at a gap, a point off the circle, a line of half
                                // the radius or more, or a turn in the other direction.
                                if (next._type != ADEVirPrimType.ADELine || Distance(((ADEVirPrim)prims[end])._p2, next._p1) > 1e-6 ||
                                    Math.Abs(Distance(circle._p1, next._p2) - circle._r) > tolerance || next.GetLength() >= circle._r / 2 ||
                                    IsLeftTurn(first._p1, first._p2, second._p2) != IsLeftTurn(((ADEVirPrim)prims[end])._p1, next._p1, next._p2))
                                    break;
                                end++;
                            }
                        }
                    }
                }
                // end − i ≥ 2 means the run holds at least three lines.
                if (end - i >= 2)
                {
                    ADEVirPrim last = (ADEVirPrim)prims[end];
                    ADEVirPrim middle = (ADEVirPrim)prims[(i + end) / 2];
                    ADEVirPrim arc = new ADEVirPrim();
                    arc.CreateCircArc(first._p1, middle._p2, last._p2);
                    result.Add(arc);
                    // The lines merged into the arc are skipped.
                    i = end + 1;
                }
                else
                {
                    result.Add(first);
                    i++;
                }
            }
            return result;
        }

        private static bool IsCollinear(ADEPoint a, ADEPoint b, ADEPoint c)
        {
            // Tolerance grows with the squared span, so long nearly straight chains still count as
            // collinear.
            return Math.Abs((b.X - a.X) * (c.Y - a.Y) - (b.Y - a.Y) * (c.X - a.X)) < 1e-9 * Math.Max(1.0, Distance(a, c) * Distance(a, c));
        }

        private static bool IsLeftTurn(ADEPoint a, ADEPoint b, ADEPoint c)
        {
            // A positive cross product means a counterclockwise turn at b.
            return (b.X - a.X) * (c.Y - a.Y) - (b.Y - a.Y) * (c.X - a.X) > 0;
        }

        // rows: v2, v1 x v2, v1 (row-vector convention)
        private static Matrix3D PlaneMatrix(Vector3D v1, Vector3D v2)
        {
            // Row-vector form: (x, y, z) maps to x*v2 + y*(v1 × v2) + z*v1.
            return new Matrix3D(v2.X, v2.Y, v2.Z, 0,
                v1.Y * v2.Z - v1.Z * v2.Y, v1.Z * v2.X - v1.X * v2.Z, v1.X * v2.Y - v1.Y * v2.X, 0,
                v1.X, v1.Y, v1.Z, 0,
                0, 0, 0, 1);
        }

        // rotation about the unit axis a by angle degrees
        private static Matrix3D RotationMatrix(Vector3D a, double angle)
        {
            // The axis must be unit length for this to be a pure rotation.
            double an = Math.PI * angle / 180.0;
            double cosA = Math.Cos(an);
            double sinA = Math.Sin(an);
            double c1 = 1 - cosA;
            return new Matrix3D(
                cosA + a.X * a.X * c1, a.X * a.Y * c1 + a.Z * sinA, a.X * a.Z * c1 - a.Y * sinA, 0,
                a.X * a.Y * c1 - a.Z * sinA, cosA + a.Y * a.Y * c1, a.Y * a.Z * c1 + a.X * sinA, 0,
                a.X * a.Z * c1 + a.Y * sinA, a.Y * a.Z * c1 - a.X * sinA, cosA + a.Z * a.Z * c1, 0,
                0, 0, 0, 1);
        }
    }
}
