using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Runtime;
using PelnoFen;

namespace NSVLibUtils;

/// <summary>
/// The block definitions of the block library drawings that PelnoFen's addresses name: the bundled
/// (NSV) and the user's sprinkler heads and valves. A library drawing that is not there has no blocks.
/// </summary>
public static class BlockDefs
{
    public static List<string> GetNSVSprinklerBlocks() => BlockNames(new HeadsAddress().BravotraDwgAddress);
    public static List<string> GetUserSprinklerBlocks() => BlockNames(new HeadsAddress().UserDwgAddress);
    public static List<string> GetNSVValveBlocks() => BlockNames(new ValvesAddress().BravotraDwgAddress);
    public static List<string> GetUserValveBlocks() => BlockNames(new ValvesAddress().UserDwgAddress);

    /// <summary>
    /// The definition of the named block in the active drawing; one the drawing lacks is copied in
    /// from the first library drawing that has it. False when none has it.
    /// </summary>
    public static bool TryGetBlock(string blockName, out ObjectId blockId)
    {
        var db = Application.DocumentManager.MdiActiveDocument.Database;
        using (var tr = db.TransactionManager.StartOpenCloseTransaction())
        {
            var blocks = (BlockTable)tr.GetObject(db.BlockTableId, OpenMode.ForRead);
            blockId = blocks.Has(blockName) ? blocks[blockName] : ObjectId.Null;
        }
        foreach (var library in Libraries())
        {
            if (!blockId.IsNull) break;
            if (File.Exists(library)) blockId = DatabaseUtils.ImporBlockDefFromSidedb(blockName, library);
        }
        return !blockId.IsNull;
    }

    /// <summary>The named block's definition (see TryGetBlock), or null when there is none.</summary>
    public static ObjectId? GetNSVBlock(string blockName) => TryGetBlock(blockName, out var id) ? id : null;

    /// <summary>The definition of the "Break Pipe" block that marks where a drawn pipe is broken.</summary>
    public static ObjectId GetBreakPipe() =>
        TryGetBlock("Break Pipe", out var id) ? id : throw new Autodesk.AutoCAD.Runtime.Exception(ErrorStatus.KeyNotFound, "No \"Break Pipe\" block in the drawing or the block libraries");

    private static IEnumerable<string> Libraries()
    {
        Address heads = new HeadsAddress(), valves = new ValvesAddress();
        // The last is PipeApp's library of pipe fittings and marks, which holds "Break Pipe".
        return [heads.BravotraDwgAddress, heads.UserDwgAddress, valves.BravotraDwgAddress, valves.UserDwgAddress, Address.cadPath + @"\dwgFiles\InsertConnectionsBlocks.dwg"];
    }

    /// <summary>The names of the blocks that the drawing file defines (not its layouts or anonymous blocks).</summary>
    private static List<string> BlockNames(string dwgPath)
    {
        var names = new List<string>();
        if (!File.Exists(dwgPath)) return names;
        using var library = new Database(false, true);
        library.ReadDwgFile(dwgPath, FileShare.Read, true, "");
        using var tr = library.TransactionManager.StartOpenCloseTransaction();
        foreach (ObjectId id in (BlockTable)tr.GetObject(library.BlockTableId, OpenMode.ForRead))
        {
            var block = (BlockTableRecord)tr.GetObject(id, OpenMode.ForRead);
            if (!block.IsLayout && !block.IsAnonymous) names.Add(block.Name);
        }
        return names;
    }
}
