/*
 * Exercises ClipperPolygon from outside: construction from profiles, XML, coordinates and point
 * lists, the Boolean operations, offsets, transforms, triangulation and measures. The four-number
 * constructor takes left, right, top and bottom in units, which every area and extent assert below
 * bears out; the two-number one makes a single point used as a containment probe. IntPoint lists
 * are scaled by Resolution: in the L test 1000 stands for 10 units. Profiles.ArchXml comes from
 * ADEWrapper.Tests.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Media.Media3D;
using ADEWrapper;
using ADEWrapper.Tests;
using Xunit;

namespace Clipper.Tests
{
    public class ClipperPolygonTests
    {
        /// <summary>
        /// A 4000 x 2000 rectangle under a half circle of radius 2000: 8e6 + 6.283e6 ≈ 14.28e6,
        /// with the top at 4000.
        /// </summary>
        private const double ArchArea = 4000 * 2000 + Math.PI * 2000 * 2000 / 2;

        [Fact]
        public void AreaOfAProfileWithArcFromXmlAndFromADEProfile()
        {
            ClipperPolygon fromProfile = new ClipperPolygon(new ADEProfile(Profiles.ArchXml));
            ClipperPolygon fromXml = new ClipperPolygon(Profiles.ArchXml, "Profile");

            // The arc is turned into segments, so the area only has to match to one part in
            // 10,000.
            Assert.Equal(ArchArea, fromProfile.Area, ArchArea * 1e-4);
            Assert.Equal(ArchArea, fromXml.Area, ArchArea * 1e-4);
            Assert.Equal(4000, fromXml.Extents.top);
            Assert.Equal(4000, fromProfile.Extents.right);

            // A round trip through ToXML must keep the area exactly; through ToADEProfile it may
            // drift a little.
            ClipperPolygon stored = new ClipperPolygon(fromProfile.ToXML());
            Assert.Equal(fromProfile.Area, stored.Area, 6);
            Assert.Equal(fromProfile.Area, new ClipperPolygon(fromProfile.ToADEProfile()).Area, ArchArea * 1e-6);
        }

        [Fact]
        public void IntersectUnionDifferenceAndOffsetOfTwoRectangles()
        {
            // a covers 0..100 in both directions and b covers 50..150, so they overlap in a 50 x
            // 50 square.
            ClipperPolygon a = new ClipperPolygon(0, 100, 100, 0);
            ClipperPolygon b = new ClipperPolygon(50, 150, 150, 50);

            Assert.Equal(2500, a.Intersect(b).Area, 6);
            Assert.Equal(17500, a.Union(b).Area, 6);
            Assert.Equal(7500, a.Difference(b).Area, 6);
            Assert.True(a.IsInside(new ClipperPolygon(10.0, 10.0)));
            Assert.False(a.IsInside(new ClipperPolygon(120.0, 10.0)));
            // Disjoint rectangles intersect to a polygon with no rings.
            Assert.Equal(0, a.Intersect(new ClipperPolygon(200, 300, 300, 200)).PolyCount);

            // An offset of 10 moves every side out with square corners: 120 x 120 with the left
            // edge at -10; -10 shrinks a to 80 x 80.
            ClipperPolygon grown = a.CreateOffset(10);
            Assert.Equal(120 * 120, grown.Area, 6);
            Assert.Equal(-10, grown.Extents.left);
            Assert.Equal(80 * 80, a.CreateOffset(-10).Area, 6);

            // A 20 x 20 hole cut from the middle gives one outer ring and one hole ring, area
            // 10000 - 400.
            ClipperPolygon withHole = a.Difference(new ClipperPolygon(40, 60, 60, 40));
            Assert.Equal(2, withHole.PolyCount);
            Assert.Equal(10000 - 400, withHole.Area, 6);
            // The circumference counts both rings: 400 outside plus 80 around the hole.
            Assert.Equal(400 + 80, withHole.GetCircumference(), 6);
            // The hole stays with its outer ring, so splitting gives one polygon.
            Assert.Single(withHole.SplitMultiplePolygons());
        }

        [Fact]
        public void BooleanOperationWithSeveralClipPolygons()
        {
            ClipperPolygon floor = new ClipperPolygon(0, 100, 100, 0);
            // The left half (0..50 by 0..100) and the lower right quarter (50..100 by 0..50) cover
            // 5000 + 2500 = 7500, leaving 2500 uncovered.
            List<ClipperPolygon> rooms = new List<ClipperPolygon> { new ClipperPolygon(0, 50, 100, 0), new ClipperPolygon(50, 100, 50, 0) };

            Assert.Equal(7500, floor.BooleanOperation(rooms, ClipType.ctIntersection).Area, 6);
            Assert.Equal(2500, floor.BooleanOperation(rooms, ClipType.ctDifference).Area, 6);
        }

        [Fact]
        public void TriangulatingASquareWithAHoleKeepsItsArea()
        {
            ClipperPolygon square = new ClipperPolygon(0, 10, 10, 0).Difference(new ClipperPolygon(4, 6, 6, 4));

            // in the plane z = 5: x along (1,0,0), y along normal x plane vector
            ArrayList triangles = square.Triangulate(new Vector3D(0, 0, 1), new Vector3D(1, 0, 0), new Point3D(0, 0, 5));

            // Eight vertices and one hole give 8 + 2 x 1 - 2 = 8 triangles.
            Assert.Equal(8, triangles.Count);
            double area = 0;
            foreach (Point3DCollection t in triangles)
            {
                Assert.Equal(3, t.Count);
                foreach (Point3D p in t)
                    Assert.Equal(5, p.Z, 9);
                // Shoelace area from x and y only, which is enough since every point lies in the
                // plane z = 5.
                area += Math.Abs((t[1].X - t[0].X) * (t[2].Y - t[0].Y) - (t[2].X - t[0].X) * (t[1].Y - t[0].Y)) / 2;
            }
            Assert.Equal(96, area, 6);
        }

        [Fact]
        public void RotateTranslateAndMirrorKeepTheShape()
        {
            ClipperPolygon rect = new ClipperPolygon(0, 10, 4, 0);

            // A 10 x 4 rectangle turned 90° about (5,2) maps (x,y) to (7 - y, x - 3), so x runs
            // 3..7 and y -3..5.
            rect.Rotate(90, 5, 2);
            Assert.Equal(40, rect.Area, 9);
            Assert.Equal(-3, rect.Extents.bottom);
            Assert.Equal(7, rect.Extents.right);

            rect.Translate(5, 20);
            Assert.Equal(17, rect.Extents.bottom);
            Assert.Equal(8, rect.Extents.left);

            ClipperPolygon l = new ClipperPolygon(new List<IntPoint> {
                new IntPoint(0, 0), new IntPoint(1000, 0), new IntPoint(1000, 200), new IntPoint(200, 200), new IntPoint(200, 600), new IntPoint(0, 600) });
            // Mirror(true) flips x within the shape's extent, so the leg moves to x 8..10: (9,5)
            // is inside and (1,5) is not.
            l.Mirror(true);
            Assert.Equal(10 * 2 + 2 * 4, l.Area, 9);
            Assert.True(l.IsInside(new ClipperPolygon(9.0, 5.0)));
            Assert.False(l.IsInside(new ClipperPolygon(1.0, 5.0)));
        }

        [Fact]
        public void MirroredShapeOfHalfUnitsKeepsItsBounds()
        {
            // an L room 10 x 7.5 with legs 4 and 3.5, mirrored horizontally
            ClipperPolygon l = new ClipperPolygon(0, 10, 3.5, 0).Union(new ClipperPolygon(0, 4, 7.5, 0));
            l.Mirror(false);
            List<IntPoint> points = l.PolyPoly.SelectMany(p => p).ToList();
            // Dividing by Resolution gives units back; the half-unit bounds 0 and 7.5 must come
            // through the mirror exactly.
            Assert.Equal(0, points.Min(p => p.Y) / (double)l.Resolution, 9);
            Assert.Equal(7.5, points.Max(p => p.Y) / (double)l.Resolution, 9);
            Assert.True(l.IsInside(new ClipperPolygon(9.0, 5.0)));
        }

        [Fact]
        public void MeasuresOfAStripLessThanOneUnitTall()
        {
            ClipperPolygon strip = new ClipperPolygon(0, 10, 0.5, 0);
            // Only checks that a strip thinner than one unit still produces a measures path with
            // points.
            Assert.True(strip.CreateMeasuresPath().PointCount > 0);
        }
    }
}
