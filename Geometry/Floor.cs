/*
 * Plain record of one storey: its name, an Index that Building.GetFloorByIndex matches on, its
 * height and its elevation.
 */
using System;

namespace Geometry
{
    public class Floor
    {
        public Floor(string fName)
        {
            Name = fName;
        }

        public int Index { get; set; }
        public string Name { get; set; }

        public double Height { get; set; }
        public double Elevation { get; set; }
    }
}
