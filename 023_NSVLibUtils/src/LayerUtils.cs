using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using PelnoFen.Enums;

namespace NSVLibUtils;

/// <summary>
/// Layer states of the active drawing. An instance remembers what it changed (the layers it unlocked,
/// the on/off state it overrode) so that it can put them back.
/// </summary>
public class LayerUtils
{
    private readonly List<string> unlocked = [];
    private readonly Dictionary<string, bool> offBefore = [];

    /// <summary>Names of the layers that are frozen now.</summary>
    public HashSet<string> FrozenLayers => Names(layer => layer.IsFrozen);

    /// <summary>Names of the layers that are off now.</summary>
    public HashSet<string> OffLayers => Names(layer => layer.IsOff);

    /// <summary>Names of the layers that are on and thawed now.</summary>
    public HashSet<string> TotalActiveLayers => Names(layer => !layer.IsOff && !layer.IsFrozen);

    /// <summary>Sets the line weight of the layer, when the drawing has it.</summary>
    public static void ChangeLineWeight(string layerName, LineWeight lineWeight) =>
        Change(layer => layer.Name == layerName, layer => layer.LineWeight = lineWeight);

    /// <summary>Unlocks every locked layer; LockLayers locks them again.</summary>
    public void UnlockLayers() => Change(layer => layer.IsLocked, layer => { layer.IsLocked = false; unlocked.Add(layer.Name); });

    /// <summary>Locks again the layers that UnlockLayers unlocked.</summary>
    public void LockLayers()
    {
        Change(layer => unlocked.Contains(layer.Name), layer => layer.IsLocked = true);
        unlocked.Clear();
    }

    /// <summary>Freezes and turns off the layers named by the enum's members (all but the current layer, which cannot be frozen, are frozen).</summary>
    public void FreezeAndOffNSVLayers<T>() where T : Enum =>
        Change(layer => Enum.GetNames(typeof(T)).Contains(layer.Name), layer => { layer.IsFrozen = !IsCurrent(layer); layer.IsOff = true; });

    /// <summary>Thaws and turns on the layers named by the enum's members.</summary>
    public void UnFreezeAndTurnOnNSVLayers<T>() where T : Enum =>
        Change(layer => Enum.GetNames(typeof(T)).Contains(layer.Name), layer => { layer.IsFrozen = false; layer.IsOff = false; });

    /// <summary>Turns off every layer but the wall layer; ResetToDefault turns them back as they were.</summary>
    public void OffAllLayersExcetpWall() =>
        Change(layer => layer.Name != BRAVOTRALayers.BRAVOTRAWall.ToString(), layer => { if (!offBefore.ContainsKey(layer.Name)) offBefore[layer.Name] = layer.IsOff; layer.IsOff = true; });

    /// <summary>Puts back the on/off state that OffAllLayersExcetpWall changed.</summary>
    public void ResetToDefault()
    {
        Change(layer => offBefore.ContainsKey(layer.Name), layer => layer.IsOff = offBefore[layer.Name]);
        offBefore.Clear();
    }

    private static bool IsCurrent(LayerTableRecord layer) => layer.ObjectId == layer.Database.Clayer;

    private static HashSet<string> Names(Func<LayerTableRecord, bool> which)
    {
        var names = new HashSet<string>();
        Change(which, layer => names.Add(layer.Name), OpenMode.ForRead);
        return names;
    }

    /// <summary>Applies the change to each layer of the active drawing that the test picks, in one committed transaction.</summary>
    private static void Change(Func<LayerTableRecord, bool> which, Action<LayerTableRecord> change, OpenMode mode = OpenMode.ForWrite)
    {
        var db = Application.DocumentManager.MdiActiveDocument.Database;
        using var tr = db.TransactionManager.StartTransaction();
        foreach (ObjectId id in (LayerTable)tr.GetObject(db.LayerTableId, OpenMode.ForRead))
        {
            var layer = (LayerTableRecord)tr.GetObject(id, OpenMode.ForRead);
            if (!which(layer)) continue;
            if (mode == OpenMode.ForWrite) layer.UpgradeOpen();
            change(layer);
        }
        tr.Commit();
    }
}
