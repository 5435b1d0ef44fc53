using System.Drawing;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;

namespace NSVLibUtils;

public static class BlockUtils
{
    /// <summary>The name the user sees of a (dynamic) block reference (019's Design_Assistant.Extensions).</summary>
    public static string TrueName(this BlockReference blockReference) => Design_Assistant.Extensions.TrueName(blockReference);

    /// <summary>
    /// Asks the user to pick an entity of a block and gives the names of the blocks that hold it,
    /// outermost first (the user's names of dynamic blocks); empty when nothing in a block is picked.
    /// </summary>
    public static List<string> SelectBlockAndGetParents()
    {
        var doc = Application.DocumentManager.MdiActiveDocument;
        var result = doc.Editor.GetNestedEntity("\nSelect block: ");
        var names = new List<string>();
        if (result.Status != PromptStatus.OK) return names;
        using var tr = doc.Database.TransactionManager.StartOpenCloseTransaction();
        foreach (var id in Enumerable.Reverse(result.GetContainers()))
        {
            var blockRef = (BlockReference)tr.GetObject(id, OpenMode.ForRead);
            names.Add(((BlockTableRecord)tr.GetObject(blockRef.DynamicBlockTableRecord, OpenMode.ForRead)).Name);
        }
        return names;
    }

    /// <summary>The preview image of the named block definition of the drawing (the active one when db is null); null when it has none.</summary>
    public static Image GetBlockDefImage(string blockName, Database db)
    {
        db ??= Application.DocumentManager.MdiActiveDocument.Database;
        using var tr = db.TransactionManager.StartOpenCloseTransaction();
        var blocks = (BlockTable)tr.GetObject(db.BlockTableId, OpenMode.ForRead);
        if (blockName == null || !blocks.Has(blockName)) return null;
        return ((BlockTableRecord)tr.GetObject(blocks[blockName], OpenMode.ForRead)).PreviewIcon;
    }

    /// <summary>Erases every reference of the named block in the active drawing, in model space and inside other blocks.</summary>
    public static void DeleteNestedBlock(string blockName)
    {
        var db = Application.DocumentManager.MdiActiveDocument.Database;
        using var tr = db.TransactionManager.StartTransaction();
        foreach (ObjectId blockId in (BlockTable)tr.GetObject(db.BlockTableId, OpenMode.ForRead))
        {
            foreach (ObjectId id in (BlockTableRecord)tr.GetObject(blockId, OpenMode.ForRead))
            {
                if (tr.GetObject(id, OpenMode.ForRead) is not BlockReference blockRef) continue;
                if (((BlockTableRecord)tr.GetObject(blockRef.DynamicBlockTableRecord, OpenMode.ForRead)).Name != blockName) continue;
                blockRef.UpgradeOpen();
                blockRef.Erase();
            }
        }
        tr.Commit();
    }
}
