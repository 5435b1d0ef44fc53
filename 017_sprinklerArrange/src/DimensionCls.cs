/*
 * Adds an aligned dimension to the current space inside the caller's transaction and returns its
 * id. The caller must commit for the dimension to be kept.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace sprinklerArrange
{
    /// <summary>
    /// Adds an aligned dimension between two points to the current space, inside the caller's
    /// transaction.
    /// </summary>
    public static class DimensionCls
    {
        public static ObjectId Draw(Document doc, Transaction tr, Point3d point1, Point3d point2, Point3d textPosition, string text, ObjectId dimStyle)
        {
            BlockTableRecord currentSpace = (BlockTableRecord)tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite);
            AlignedDimension dimension = new AlignedDimension(point1, point2, textPosition, text, dimStyle);
            // Defaults come from the document's own database rather than the working one.
            dimension.SetDatabaseDefaults(doc.Database);
            ObjectId id = currentSpace.AppendEntity(dimension);
            // Registering it with the transaction ties it to the caller's commit or abort.
            tr.AddNewlyCreatedDBObject(dimension, true);
            return id;
        }
    }
}
