/*
 * Holds one sprinkler layout's settings: orientation, type and unit choose the spacing and
 * coverage tables, while LayoutAreaPoints, Scale and PendentBlockRef set where Options.Draw places
 * blocks and how it sizes them.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using PelnoFen.Enums;
using sprinklerArrange;
using SprinklerOrientation = PelnoFen.Enums.SprinklerOrientation;
using System.Collections.Generic;

namespace sprinklerArrange
{
    public class Sprinkler
    {
        public SprinklerOrientation Orientation { get; set; }
        public SprinklerType sprinklerType { get; set; }
        public string Spacing { get; set; }
        public string Coverage { get; set; }
        public string MaxShadow { get; set; }
        public List<Point3d> LayoutAreaPoints { get; set; }
        public Unit Unit { get; set; }
        public double Scale { get; set; }
        public ObjectId PendentBlockRef { get; set; }
    }
}
