/*
 * Checks ADEProfile geometry on hand-written profile XML and on polygons built by Profiles. It
 * covers extents and arc lengths, turning arcs into straight line prims, arcs through three points
 * and point-on-prim tests. It also covers the split into rectangles and triangles (TriRects) with
 * their areas and formulas, and the mapping between real and frontal or top profiles. Each
 * expected value is worked out from the drawn shape.
 */
using System;
using System.Windows.Media.Media3D;
using Xunit;

namespace ADEWrapper.Tests
{
    public class ProfileTests
    {
        [Fact]
        public void ProfileFromXmlWithArcHasExtentsLinesAndArcLength()
        {
            // ArchXml has a 4000 bottom, 2000 sides and a half circle of radius 2000 on top. So
            // the extents run 0..4000 both ways, and the longest part is the arc: π × 2000 ≈
            // 6283.19, longer than the 4000 line.
            ADEProfile profile = new ADEProfile(Profiles.ArchXml);

            Assert.True(profile.hasRoundParts);
            Assert.Equal(0, profile.Left, 6);
            Assert.Equal(4000, profile.Right, 6);
            Assert.Equal(0, profile.Bottom, 6);
            Assert.Equal(4000, profile.Top, 6);
            Assert.Equal(Math.PI * 2000, profile.GetLongestPart(), 6);

            // The three lines stay and the 180° arc becomes 180 lines, one per degree at 360 per
            // full circle. The loop then checks that each line starts where the previous one ends.
            ADEProfile lines = profile.ToLines(360);
            Assert.Equal(1, lines.LoopCount);
            Assert.Equal(3 + 180, lines.PrimCount);
            Assert.False(lines.hasRoundParts);
            ADEVirPrim last = (ADEVirPrim)lines.Prims[0];
            for (int i = 1; i < lines.PrimCount; i++)
            {
                ADEVirPrim line = (ADEVirPrim)lines.Prims[i];
                Assert.Equal(ADEVirPrimType.ADELine, line.PrimType);
                Assert.Equal(last.p2.X, line.p1.X, 6);
                Assert.Equal(last.p2.Y, line.p1.Y, 6);
                last = line;
            }
        }

        [Fact]
        public void ArcListedAgainstTheLoopIsTurnedWhenMadeLines()
        {
            // same arch, but the loop runs clockwise: the arc (stored counter-clockwise) is walked from its end
            string xml = "<Profile Perimeter=\"0\" Area=\"0\"><Loops Count=\"1\"><Loop Count=\"4\">" +
                "<VirPrim Kind=\"2\"><StartPoint x=\"0\" y=\"0\"/><EndPoint x=\"0\" y=\"2000\"/></VirPrim>" +
                "<VirPrim Kind=\"5\" Radius=\"2000\" StartAngle=\"0\" EndAngle=\"180\"><CenterPoint x=\"2000\" y=\"2000\"/></VirPrim>" +
                "<VirPrim Kind=\"2\"><StartPoint x=\"4000\" y=\"2000\"/><EndPoint x=\"4000\" y=\"0\"/></VirPrim>" +
                "<VirPrim Kind=\"2\"><StartPoint x=\"4000\" y=\"0\"/><EndPoint x=\"0\" y=\"0\"/></VirPrim>" +
                "</Loop></Loops></Profile>";
            // The loop reaches the arc at (0,2000), its 180° end, so the line pieces must run from
            // there. Prims[1] starts at (0,2000), and Prims[180], the last of the 180 pieces, ends
            // at (4000,2000).
            ADEProfile lines = new ADEProfile(xml).ToLines(360);

            ADEVirPrim firstArcLine = (ADEVirPrim)lines.Prims[1];
            Assert.Equal(0, firstArcLine.p1.X, 6);
            Assert.Equal(2000, firstArcLine.p1.Y, 6);
            ADEVirPrim lastArcLine = (ADEVirPrim)lines.Prims[180];
            Assert.Equal(4000, lastArcLine.p2.X, 6);
            Assert.Equal(2000, lastArcLine.p2.Y, 6);
        }

        [Fact]
        public void ArcThroughPointsInARowAndPointsOnPrims()
        {
            // three points in a row: the centre is the middle of the chord
            ADEVirPrim arc = new ADEVirPrim();
            // (0,0), (1000,500) and (2000,1000) all lie on y = x/2, so no circle passes through
            // them; p1 is expected at the chord's middle.
            arc.CreateCircArc(new ADEPoint(0, 0), new ADEPoint(1000, 500), new ADEPoint(2000, 1000));
            Assert.Equal(1000, arc.p1.X, 6);
            Assert.Equal(500, arc.p1.Y, 6);

            ADEVirPrim point = new ADEVirPrim();
            point.CreatePoint(10, 20);
            Assert.True(point.IsPointOnPrim(new ADEPoint(10, 20)));

            ADEVirPrim line = new ADEVirPrim();
            // The line rises with slope 2 from (0.1,0.1), so at x = 0.2 it passes y = 0.3.
            // (0.2,0.4) is therefore 0.1 off the line, while the start point is on it.
            line.CreateLine(0.1, 0.1, 0.4, 0.7);
            Assert.True(line.IsPointOnPrim(new ADEPoint(0.1, 0.1)));
            Assert.False(line.IsPointOnPrim(new ADEPoint(0.2, 0.4)));
        }

        [Fact]
        public void MirroredArcStillMeetsItsLines()
        {
            // quarter circle around (0,0) from (2000,0) to (0,2000), mirrored about the y axis and moved back to the left edge
            string xml = "<Profile Perimeter=\"0\" Area=\"0\"><Loops Count=\"1\"><Loop Count=\"3\">" +
                "<VirPrim Kind=\"2\"><StartPoint x=\"0\" y=\"0\"/><EndPoint x=\"2000\" y=\"0\"/></VirPrim>" +
                "<VirPrim Kind=\"5\" Radius=\"2000\" StartAngle=\"0\" EndAngle=\"90\"><CenterPoint x=\"0\" y=\"0\"/></VirPrim>" +
                "<VirPrim Kind=\"2\"><StartPoint x=\"0\" y=\"2000\"/><EndPoint x=\"0\" y=\"0\"/></VirPrim>" +
                "</Loop></Loops></Profile>";
            ADEProfile profile = new ADEProfile(xml);
            // After the flip and the shift of 2000, the arc centre moves from (0,0) to (2000,0).
            // Its ends (2000,0) and (0,2000) become (0,0) and (2000,2000).
            profile.Mirror(false);

            // now the line runs from (2000,0) to (0,0), the arc from there up to (2000,2000)
            ADEProfile lines = profile.ToLines(360);
            // A quarter arc gives 90 pieces, Prims[1] to Prims[90].
            ADEVirPrim firstArcLine = (ADEVirPrim)lines.Prims[1];
            Assert.Equal(0, firstArcLine.p1.X, 6);
            Assert.Equal(0, firstArcLine.p1.Y, 6);
            ADEVirPrim lastArcLine = (ADEVirPrim)lines.Prims[90];
            Assert.Equal(2000, lastArcLine.p2.X, 6);
            Assert.Equal(2000, lastArcLine.p2.Y, 6);
        }

        [Fact]
        public void TriRectsOfAnLShapedProfile()
        {
            // An L of six corners: a 6000 × 2000 bar along the bottom and a 2000 × 3000 arm up the
            // left side, 18e6 in all.
            ADEProfile profile = Profiles.Polygon(new double[] { 0, 0, 6000, 0, 6000, 2000, 2000, 2000, 2000, 5000, 0, 5000 });

            // Parsing what ToXML(…, true) writes must give the TriRects back, so they survive a
            // save and reload.
            ADEProfile saved = new ADEProfile(profile.ToXML(Profiles.Nfi, true));

            Assert.Equal(2, saved.TriRects.Count);
            ADETriRect bottom = (ADETriRect)saved.TriRects[0];
            ADETriRect top = (ADETriRect)saved.TriRects[1];
            Assert.Equal(ADETriRectAreaType.ADETriRectRectangle, bottom.aType);
            Assert.Equal(12e6, bottom.Area, 3);
            Assert.Equal(6e6, top.Area, 3);
            // With divisor 1000, the sides 6000 and 2000 print as 6.00 and 2.00, and the area 12e6
            // prints as 12.00.
            bottom.CalculateFormula(Profiles.Nfi, 1000);
            Assert.Equal("a*b", bottom.Formula);
            Assert.Equal("6.00 * 2.00 = 12.00", bottom.Result);
            Assert.Equal(2000, top.Profile.Right - top.Profile.Left, 6);
        }

        [Fact]
        public void TriRectsOfGableHoleAndArcAddUpToTheArea()
        {
            // wall 8000 x 3000 with a gable up to 5000 and a window hole
            ADEProfile gable = Profiles.Polygon(new double[] { 0, 0, 8000, 0, 8000, 3000, 4000, 5000, 0, 3000 }, Profiles.Rect(1000, 1000, 2000, 2000));
            // ToXML is called for the TriRects it fills in; its returned text is not used.
            gable.ToXML(Profiles.Nfi, true);
            // 8000 × 3000 = 24e6 for the wall, plus 8000 × 2000 / 2 = 8e6 for the gable triangle,
            // less 1000 × 1000 for the hole, gives 31e6.
            Assert.Equal(8000 * 3000 + 8000 * 2000 / 2 - 1000 * 1000, Profiles.SumOfAreas(gable.TriRects), 3);
            Assert.Contains(gable.TriRects.ToArray(), t => ((ADETriRect)t).aType == ADETriRectAreaType.ADETriRectRightTriangle);

            ADEProfile arch = new ADEProfile(Profiles.ArchXml);
            arch.ToXML(Profiles.Nfi, true);
            // 8e6 for the 4000 × 2000 rectangle, plus π × 2000² / 2 ≈ 6.283e6 for the half circle.
            Assert.Equal(8e6 + Math.PI * 2000 * 2000 / 2, Profiles.SumOfAreas(arch.TriRects), 3);
            ADETriRect segment = (ADETriRect)arch.TriRects[1];
            Assert.Equal(ADETriRectAreaType.ADETriRectCircuarSegment, segment.aType);
            segment.CalculateFormula(Profiles.Nfi, 1000);
            // In units of 1000, the chord is 4.00, the radius 2.00 and the arc length 6.28. The
            // bracket (2.00 − 2.00) is zero for a half circle, leaving 6.28 × 2.00 / 2 = 6.28.
            Assert.Equal("(4.00 * (2.00 - 2.00) + 6.28 * 2.00) / 2 = 6.28", segment.Result);
        }

        [Fact]
        public void ConcaveArcTakesItsSegmentOff()
        {
            // 4000 x 4000 square whose top is bent inwards by a half circle of radius 2000
            string xml = "<Profile Perimeter=\"0\" Area=\"0\"><Loops Count=\"1\"><Loop Count=\"4\">" +
                "<VirPrim Kind=\"2\"><StartPoint x=\"0\" y=\"0\"/><EndPoint x=\"4000\" y=\"0\"/></VirPrim>" +
                "<VirPrim Kind=\"2\"><StartPoint x=\"4000\" y=\"0\"/><EndPoint x=\"4000\" y=\"4000\"/></VirPrim>" +
                "<VirPrim Kind=\"5\" Radius=\"2000\" StartAngle=\"180\" EndAngle=\"180\"><CenterPoint x=\"2000\" y=\"4000\"/></VirPrim>" +
                "<VirPrim Kind=\"2\"><StartPoint x=\"0\" y=\"4000\"/><EndPoint x=\"0\" y=\"0\"/></VirPrim>" +
                "</Loop></Loops></Profile>";
            ADEProfile profile = new ADEProfile(xml);
            profile.ToXML(Profiles.Nfi, true);
            // The half circle is taken out of the square: 16e6 − π × 2000² / 2 ≈ 9.717e6.
            Assert.Equal(16e6 - Math.PI * 2000 * 2000 / 2, Profiles.SumOfAreas(profile.TriRects), 3);
        }

        [Fact]
        public void FrontalProfileOfAWallGoesBackToTheWall()
        {
            ADEProfile wall = Profiles.Polygon(Profiles.Rect(0, 0, 5000, 2500));
            Vector3D normal = new Vector3D(0, -1, 0);
            Vector3D along = new Vector3D(1, 0, 0);
            Point3D reference = new Point3D(1000, 0, 0);

            // Left moves from 0 to 1000, the reference x, and Right moves to 5000 + 1000; the 2500
            // height stays.
            ADEProfile frontal = wall.GetFrontalProfile(normal, along, reference, 90);
            frontal.CalcExtents();
            Assert.Equal(1000, frontal.Left, 6);
            Assert.Equal(6000, frontal.Right, 6);
            Assert.Equal(2500, frontal.Top - frontal.Bottom, 6);

            // Converting back with the opposite angle must give the wall's corners again, checked
            // at the start point of each of the four lines.
            ADEProfile back = frontal.GetRealProfileFromFrontal(normal, along, reference, -90);
            for (int i = 0; i < 4; i++)
            {
                Assert.Equal(((ADEVirPrim)wall.Prims[i]).p1.X, ((ADEVirPrim)back.Prims[i]).p1.X, 6);
                Assert.Equal(((ADEVirPrim)wall.Prims[i]).p1.Y, ((ADEVirPrim)back.Prims[i]).p1.Y, 6);
            }
        }

        [Fact]
        public void TopProfileOfARoofFace()
        {
            // roof face rising 45 degrees towards +y from the eave at y = 1000, z = 3000
            double s = Math.Sqrt(0.5);
            // The face is 2000/s = 2000√2 ≈ 2828.43 long up its slope. At 45° that is a run of
            // 2000, so seen from above it spans y 1000..3000.
            ADEProfile face = Profiles.Polygon(Profiles.Rect(0, 0, 4000, 2000 / s));
            ADEProfile top = face.GetTopProfile(new Vector3D(0, -s, s), new Vector3D(1, 0, 0), new Point3D(0, 1000, 3000));

            Assert.Equal(0, top.Left, 6);
            Assert.Equal(4000, top.Right, 6);
            Assert.Equal(1000, top.Bottom, 6);
            Assert.Equal(3000, top.Top, 6);
        }
    }
}
