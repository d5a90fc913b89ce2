// Stand-in for PresentationCore's System.Windows.Media.Media3D.Point3DCollection (not available under Mono):
// an ordered list of points (the triangles the program builds).
using System;
using System.Collections.ObjectModel;

namespace System.Windows.Media.Media3D
{
    [Serializable]
    public sealed class Point3DCollection : Collection<Point3D>
    {
    }
}
