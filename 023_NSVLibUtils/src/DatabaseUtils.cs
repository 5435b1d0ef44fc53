using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;

namespace NSVLibUtils;

public static class DatabaseUtils
{
    /// <summary>
    /// Copies the named block definition from the drawing file into the active drawing and returns its
    /// id there (a definition the drawing already has is kept). Returns ObjectId.Null when the file
    /// does not define the block.
    /// </summary>
    public static ObjectId ImporBlockDefFromSidedb(string blockName, string dwgPath)
    {
        var db = Application.DocumentManager.MdiActiveDocument.Database;
        using var sideDb = new Database(false, true);
        sideDb.ReadDwgFile(dwgPath, FileShare.Read, true, "");
        var ids = new ObjectIdCollection();
        using (var tr = sideDb.TransactionManager.StartTransaction())
        {
            var blocks = (BlockTable)tr.GetObject(sideDb.BlockTableId, OpenMode.ForRead);
            if (blocks.Has(blockName)) ids.Add(blocks[blockName]);
            tr.Commit();
        }
        if (ids.Count == 0) return ObjectId.Null;
        var mapping = new IdMapping();
        sideDb.WblockCloneObjects(ids, db.BlockTableId, mapping, DuplicateRecordCloning.Ignore, false);
        return mapping[ids[0]].Value;
    }

    /// <summary>Appends the entities to the current space of the drawing (see ObjectsUtils.DrawObjects).</summary>
    public static ObjectIdCollection DrawObjects(this Database db, params Entity[] entities) => ObjectsUtils.DrawObjects(db, entities);

    /// <summary>Erases the objects from the drawing (see ObjectsUtils.RemoveObject).</summary>
    public static void RemoveObject(this Database db, ObjectIdCollection ids) => ObjectsUtils.RemoveObject(db, ids);
}
