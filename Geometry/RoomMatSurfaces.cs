namespace Geometry
{
    using System.Windows.Media.Media3D;

    /// <summary>
    /// Nutzflächenbegrenzungsflächen
    /// </summary>
    public class RoomMatSurfaces
    {
        /// <summary>
        /// Initializes a new instance of the <see cref="RoomMatSurfaces"/> class.
        /// </summary>
        public RoomMatSurfaces()
        {
        }
    }
}
