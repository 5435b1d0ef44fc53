using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using PelnoFen.Enums;

namespace NSVLibUtils;

/// <summary>
/// Selections of the drawn pipes: pipe lines are LINEs on the PIPE layer; a pretty pipe is the wide
/// LWPOLYLINE on the NSVPrettyPipe layer (where 008 finds them too) drawn over a pipe line. Each gives null when
/// nothing matches.
/// </summary>
public static class FilterSelection
{
    /// <summary>The pipe lines that cross the window between the two corners.</summary>
    public static ObjectIdCollection GetPipeInWindow(Editor ed, Tuple<Point3d, Point3d> window) =>
        Ids(ed.SelectCrossingWindow(window.Item1, window.Item2, Filter("LINE", NSVLayers.PIPE.ToString())));

    /// <summary>Every pretty pipe of the drawing.</summary>
    public static ObjectIdCollection GetPrettyPipe(Editor ed) => Ids(ed.SelectAll(PrettyPipeFilter()));

    /// <summary>The pretty pipes drawn over the pipe line: those crossing it whose first segment's middle lies on it.</summary>
    public static ObjectIdCollection GetPrettyPipe(Editor ed, Line pipe)
    {
        var crossing = Ids(ed.SelectFence(new Point3dCollection([pipe.StartPoint, pipe.EndPoint]), PrettyPipeFilter()));
        if (crossing == null) return null;
        var over = new ObjectIdCollection();
        using var tr = ed.Document.Database.TransactionManager.StartOpenCloseTransaction();
        foreach (ObjectId id in crossing)
            if (tr.GetObject(id, OpenMode.ForRead) is Polyline pl && pl.NumberOfVertices > 1 && pl.GetLineSegmentAt(0).MidPoint.IsPointOnLine(pipe)) over.Add(id);
        return over.Count == 0 ? null : over;
    }

    private static SelectionFilter PrettyPipeFilter() => Filter("LWPOLYLINE", "NSVPrettyPipe");

    private static SelectionFilter Filter(string type, string layer) =>
        new([new TypedValue((int)DxfCode.Start, type), new TypedValue((int)DxfCode.LayerName, layer)]);

    private static ObjectIdCollection Ids(PromptSelectionResult result) =>
        result.Status == PromptStatus.OK ? new ObjectIdCollection(result.Value.GetObjectIds()) : null;
}
