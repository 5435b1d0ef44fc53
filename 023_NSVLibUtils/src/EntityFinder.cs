/*
 * Collects the block references in the active drawing whose block name is in either of BlockDefs'
 * two sprinkler name lists. A single filtered SelectAll finds them, and each one is then opened
 * for read. An empty list is returned when there are no names or the selection fails.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;

namespace NSVLibUtils;

public static class EntityFinder
{
    /// <summary>The references of the library sprinkler blocks (bundled and the user's) in the active drawing.</summary>
    public static List<Entity> FindAllSprinklers()
    {
        var doc = Application.DocumentManager.MdiActiveDocument;
        var names = BlockDefs.GetNSVSprinklerBlocks().Concat(BlockDefs.GetUserSprinklerBlocks()).ToList();
        var sprinklers = new List<Entity>();
        // With no names, there is nothing to match, so the filter is never built.
        if (names.Count == 0) return sprinklers;
        // The names are joined with commas, which the block-name filter reads as alternatives, so
        // one selection covers every listed block.
        var result = doc.Editor.SelectAll(new SelectionFilter([
            new TypedValue((int)DxfCode.Start, "INSERT"), new TypedValue((int)DxfCode.BlockName, string.Join(",", names))]));
        // Finding no match also lands here.
        if (result.Status != PromptStatus.OK) return sprinklers;
        using var tr = doc.Database.TransactionManager.StartOpenCloseTransaction();
        foreach (var id in result.Value.GetObjectIds()) sprinklers.Add((Entity)tr.GetObject(id, OpenMode.ForRead));
        return sprinklers;
    }
}
