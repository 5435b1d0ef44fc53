/*
 * Static slots shared by every caller: the current room walls and a soffit list.
 */
using Autodesk.AutoCAD.DatabaseServices;
using System.Collections.Generic;

namespace Design_Assistant
{
    static class Structures
    {
        public static RoomWalls Wall { get; set; }
        public static List<SoffitStructure> SoffitStructutes { get; set; }
    }
}
