using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using QuikGraph;

namespace NSVLibUtils.To3dPipe;

/// <summary>A point of a pipe network.</summary>
public class PipeNode
{
    public Point3d Point { get; set; }
}

/// <summary>A pipe between two points of a network, with the data its drawn line keeps.</summary>
public class PipeEdge(PipeNode source, PipeNode target) : IEdge<PipeNode>
{
    public PipeNode Source { get; } = source;
    public PipeNode Target { get; } = target;
    public bool isMain { get; set; }
    public string size { get; set; }
    public string dia { get; set; }
    public string cFactor { get; set; }
    public string material { get; set; }
    /// <summary>The line drawn for the pipe; Null while none is drawn.</summary>
    public ObjectId LineObjID { get; set; }
}
