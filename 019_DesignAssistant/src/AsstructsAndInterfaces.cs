using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System.Collections.Generic;

namespace Design_Assistant
{
    internal interface IKeyword
    {
        /// <summary>
        /// Is used for adding property keywords to get input data.
        /// </summary>
        string KeywordString { get; }
    }
    internal interface IMessage
    {
        /// <summary>
        /// Is used for adding property message to get input data.
        /// </summary>
        string MessageString { get; }
    }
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

}
