using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace NSVLibUtils;

public static class BlockBoundingBox
{
    /// <summary>
    /// The rectangle around a block reference's shape as a closed polyline: the box of its block
    /// definition's entities, placed as the reference places it and then moved by transform (the
    /// placement of the blocks that hold the reference, Identity for one in model space).
    /// </summary>
    public static Polyline StandardPolylineCreator(Transaction tr, ObjectId blockRefId, Matrix3d transform)
    {
        var blockRef = (BlockReference)tr.GetObject(blockRefId, OpenMode.ForRead);
        var box = new Extents3d();
        bool empty = true;
        foreach (ObjectId id in (BlockTableRecord)tr.GetObject(blockRef.BlockTableRecord, OpenMode.ForRead))
        {
            if (tr.GetObject(id, OpenMode.ForRead) is not Entity entity || entity is AttributeDefinition) continue;
            var extents = entity.GeometricExtents;
            if (empty) box = extents; else box.AddExtents(extents);
            empty = false;
        }
        if (empty) return null;
        var place = transform * blockRef.BlockTransform;
        var (min, max) = (box.MinPoint, box.MaxPoint);
        var polyline = new Polyline();
        foreach (var corner in new[] { min, new Point3d(max.X, min.Y, min.Z), max, new Point3d(min.X, max.Y, min.Z) })
        {
            var p = corner.TransformBy(place);
            polyline.AddVertexAt(polyline.NumberOfVertices, new Point2d(p.X, p.Y), 0, 0, 0);
        }
        polyline.Closed = true;
        return polyline;
    }
}
