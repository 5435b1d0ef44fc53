/*
 * Static holder of the current room wall and soffit polylines, which the other classes set and
 * read.
 */
using Autodesk.AutoCAD.DatabaseServices;
using System.Collections.Generic;

namespace GardaVik.Objects
{
    internal static class Structures
    {
        public static Polyline Wall { get; set; }
        public static List<Polyline> SoffitStructutes { get; internal set; } = new List<Polyline>();
    }
}
