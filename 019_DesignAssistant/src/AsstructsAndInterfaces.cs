using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System.Collections.Generic;

namespace Design_Assistant
{
    /// <summary>
    /// None is the first member, so it is the default value of this enum.
    /// </summary>
    enum CommandName
    {
        None,
        NSL,
        CheckNSL,
        NPC,
        NSIT,
        NSHR,
        NCP,
        DeleteNSVObjects
    }

    internal interface IMeshFilter
    {
        List<Mesh> TotalMesh { get; }
        List<Mesh> FilterMesh();
    }

    /// <summary>
    /// Supplies an aligned position from the current one, and a fixed position that may be absent.
    /// </summary>
    public interface IPreviousSprinklerAligner
    {
        Point3d GetAlignment(Point3d currentPosition);

        Point3d? FixedSprinklerPosition { get; }
    }

    /// <summary>
    /// The colour indexes that mark a region: red for what is left uncovered or shadowed beyond the
    /// limit, green for what is covered (the mesh colours of SoffitStructure).
    /// </summary>
    public enum BASE_COLORS
    {
        RED = 240,
        GREEN = 150
    }

    /// <summary>
    /// One edge of a mesh cell and what it lies on (a wall, a soffit face, or neither).
    /// </summary>
    public class Bound
    {
        public Line Line { get; set; }
        public Enums.MeshComponent Type { get; set; }
    }

    /// <summary>
    /// Keeps the last region the pendent jig could not draw, for inspection in a debugger.
    /// </summary>
    internal static class Debugger
    {
        public static Region UncoveredArea { get; set; }
    }

}
