using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using JIGBlockRef;

namespace InsertNodeNumbering;

/// <summary>
/// Drags one node reference, built at the UCS origin, to the point picked. Its keywords go back to NIN:
/// S continues from a picked node, D or I switches to double or single nodes, SC scales, C asks a new number.
/// </summary>
public class NodeJig : DragEntitiesFromOriginJig
{
    private readonly BlockReference _blkRef;
    private readonly Point3d _origin;
    private readonly bool _single;

    public NodeJig(Matrix3d ucs, Transaction tr, BlockReference blkRef, Dictionary<ObjectId, ObjectId> atts, bool single)
        : base(tr, blkRef, atts)
    {
        _blkRef = blkRef;
        _origin = Point3d.Origin.TransformBy(ucs);
        _single = single;
    }

    /// <summary>
    /// Drags the node; on a picked point the reference and its attributes are moved there.
    /// </summary>
    public PromptResult Run(Editor ed)
    {
        PromptResult res = ed.Drag(this);
        if (res.Status == PromptStatus.OK)
        {
            _blkRef.TransformBy(Matrix3d.Displacement(dragPoint.GetAsVector()));
        }
        return res;
    }

    protected override SamplerStatus Sampler(JigPrompts prompts)
    {
        var opts = new JigPromptPointOptions();
        opts.UserInputControls = UserInputControls.Accept3dCoordinates | UserInputControls.NullResponseAccepted;
        if (_single)
        {
            opts.SetMessageAndKeywords("\nInsert Node or [Select node/Double node/SCale/Change number]", "S D SC C");
        }
        else
        {
            opts.SetMessageAndKeywords("\nInsert Node or [Select node/sIngle node/SCale/Change number]", "S I SC C");
        }

        PromptPointResult pointResult = prompts.AcquirePoint(opts);

        // The base jig moves the block by dragPoint as a vector, so dragPoint is kept as the way from
        // the UCS origin, where the block was built, to the point picked.
        Point3d moved = Point3d.Origin + _origin.GetVectorTo(pointResult.Value);
        if (moved.IsEqualTo(dragPoint))
        {
            return SamplerStatus.NoChange;
        }

        dragPoint = moved;
        return SamplerStatus.OK;
    }
}
