/*
 * Provides planar geometry helpers and an edge record built from them. The helpers use only X and
 * Y: they convert between radians and degrees, measure lengths, and give directions, slopes and
 * angles. ClipperEdge stores an edge's endpoints and its angles at both ends. The angles are
 * either worked out from neighbouring points through GeoHelperTools.Angle or passed in. It then
 * derives a slope and an integer priority from the endpoints. Each edge creates its own
 * GeoHelperTools, which keeps no state between calls.
 */
using System;
using System.Windows.Media.Media3D;

namespace Clipper
{
    public class GeoHelperTools
    {
        public double RadToDeg(double radians)
        {
            return radians * 180 / Math.PI;
        }

        public double DegToRad(double deg)
        {
            return deg * Math.PI / 180;
        }

        /// <summary>
        /// Z is ignored, so this is the length of the line projected onto the XY plane.
        /// </summary>
        public double LengthOfLine(Point3D p1, Point3D p2)
        {
            double dx = p2.X - p1.X;  // delta x
            double dy = p2.Y - p1.Y;  // delta y
            return Math.Sqrt(Math.Pow(dy, 2) + Math.Pow(dx, 2));
        }

        public double LengthOfLine(IntPoint p1, IntPoint p2)
        {
            double dx = p2.X - p1.X;  // delta x
            double dy = p2.Y - p1.Y;  // delta y
            return Math.Sqrt(Math.Pow(dy, 2) + Math.Pow(dx, 2));
        }

        public double DirectionOfVector(System.Windows.Media.Media3D.Vector3D v)
        {
            // Atan2 gives a direction from -180 to 180 degrees, with the sign kept, for example
            // (0,-1) gives -90 rather than 270.
            double direction = Math.Atan2(v.Y, v.X);

            return RadToDeg(direction);
        }

        public double DirectionOfLine(Point3D p1, Point3D p2)
        {
            double dx = p2.X - p1.X;  // delta x
            double dy = p2.Y - p1.Y;  // delta y

            return DirectionOfVector(new System.Windows.Media.Media3D.Vector3D(dx, dy, 0));
        }

        public double GetSlope(IntPoint p1, IntPoint p2)
        {
            return GetSlope(p1.X, p1.Y, p2.X, p2.Y);
        }

        public double GetSlopeDegree(IntPoint p1, IntPoint p2)
        {
            return GetSlopeDegree(p1.X, p1.Y, p2.X, p2.Y);
        }

        /// <summary>
        /// Returns the angle at p0 turned from the ray to p2 round to the ray to p1, kept in the
        /// range 0 to under 360; with p0 (0,0), p1 (0,1) and p2 (1,0) it is 90, and swapping p1 and
        /// p2 gives -90 raised to 270.
        /// </summary>
        public double Angle(IntPoint p1, IntPoint p0, IntPoint p2)
        {
            double vx0 = (double)(p1.X - p0.X);   // vector 0
            double vy0 = (double)(p1.Y - p0.Y);
            double vx1 = (double)(p2.X - p0.X);   // vector 1
            double vy1 = (double)(p2.Y - p0.Y);
            double ang0 = Math.Atan2(vy0, vx0);   // angle of vector 0, in radians
            double ang1 = Math.Atan2(vy1, vx1);   // angle of vector 1
            double ang = RadToDeg(ang0 - ang1);    // angle between vectors, in degrees
            while (ang < 0)
                ang += 360;

            return ang;
        }

        public double GetSlope(double x1, double y1, double x2, double y2)
        {
            //1 passes along local x-axis prior to rotation
            double dx = x2 - x1;
            //1 passes along local y-axis prior to rotation
            double dy = y2 - y1;
            //Declare/initialise variable.
            double slope = 0;

            // A zero dx becomes 1E-16, so a vertical line returns a huge slope with the sign of
            // dy, such as 5E16 for dy 5, and coincident points return 0.
            if (dx == 0)
                dx = 1E-16;

            if (dx != 0)
                //1 Line is not vertical with respect to global co-ords
                slope = dy / dx; //2Return slope of local y axis

            return slope;
        }

        public double GetSlopeDegree(double x1, double y1, double x2, double y2)
        {
            //1 passes along local x-axis prior to rotation
            double dx = x2 - x1;
            //1 passes along local y-axis prior to rotation
            double dy = y2 - y1;
            //Declare/initialise variable.
            double slope = 0;

            if (dx == 0)
                dx = 1E-16;

            if (dx != 0)
                //1 Line is not vertical with respect to global co-ords
                slope = dy / dx; //2Return slope of local y axis

            // Abs of Atan in degrees gives a reference angle from 0 to 90, which the quadrant
            // tests below turn into a heading from 0 to 360; dx -1, dy -1 gives 45 and then 225,
            // while a downward vertical has dx 1E-16 and so maps to 360 - 90 = 270.
            slope = Math.Abs(Math.Atan(slope) * 180 / Math.PI);

            //1st Quad
            if ((dx >= 0) && (dy >= 0))
                slope = slope + 0;

            //4th Quad
            if ((dx >= 0) && (dy < 0))
                slope = 360 - slope;

            //3rd Quad
            if ((dx < 0) && (dy < 0))
                slope = 180 + slope;

            //2nd Quad
            if ((dx < 0) && (dy >= 0))
                slope = 180 - slope;

            //2 converts atan into range 0-360.

            return slope;
        }

        public Vector3D GetNormalVector(Point3D p1, Point3D p2)
        {
            return GetNormalVector(DirectionOfLine(p1, p2));
        }

        public Vector3D GetNormalVector(double direction)
        {
            return new Vector3D();
        }
    }

    public class ClipperEdge
    {
        public IntPoint StartPoint;
        public IntPoint EndPoint;
        public double StartAngle;
        public double EndAngle;
        public int Priority;
        public double Slope;

        private GeoHelperTools _gh;

        /// <summary>
        /// p0 is the point before startPoint and p3 the point after endPoint, so StartAngle is
        /// measured at startPoint and EndAngle at endPoint.
        /// </summary>
        public ClipperEdge(IntPoint p0, IntPoint startPoint, IntPoint endPoint, IntPoint p3)
        {
            _gh = new GeoHelperTools();
            StartPoint = startPoint;
            EndPoint = endPoint;
            StartAngle = _gh.Angle(p0, startPoint, endPoint);
            EndAngle = _gh.Angle(startPoint, endPoint, p3);
            Slope = _gh.GetSlope(StartPoint, EndPoint);
            // Convert.ToInt32 rounds the length to the nearest integer, sending halves to the even
            // neighbour, so 2.5 becomes 2.
            Priority = Convert.ToInt32(_gh.LengthOfLine(StartPoint, EndPoint));

            // Each end whose angle is exactly 90 doubles the priority, so a 10 unit edge with
            // right angles at both ends scores 40; 270 does not count.
            if (StartAngle == 90)
            {
                Priority = Priority * 2;
            } 
            
            if (EndAngle == 90)
            {
                Priority = Priority * 2;
            }
        }

        /// <summary>
        /// Takes both angles as given rather than deriving them, then sets slope and priority by
        /// the same rules as the other constructor.
        /// </summary>
        public ClipperEdge(IntPoint startPoint,
                           IntPoint endPoint,
                           double startAngle,
                           double endAngle)
        {
            _gh = new GeoHelperTools();
            StartPoint = startPoint;
            EndPoint = endPoint;
            StartAngle = startAngle;
            EndAngle = endAngle;
            Slope = _gh.GetSlope(StartPoint, EndPoint);
            Priority = Convert.ToInt32(_gh.LengthOfLine(StartPoint, EndPoint));

            if (StartAngle == 90)
            {
                Priority = Priority * 2;
            }

            if (EndAngle == 90)
            {
                Priority = Priority * 2;
            }
        }

    }
}
