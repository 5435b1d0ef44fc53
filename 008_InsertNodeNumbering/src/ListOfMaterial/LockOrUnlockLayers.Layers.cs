/*
 * Records which layers of the drawing are locked and later locks or unlocks layers against that
 * record. LockedLayers reads the set in a transaction of its own. LockUnlockLayers takes that set
 * back and either locks every other layer or unlocks only the recorded ones, then regenerates the
 * view. The set has to be read before any locking, since once everything is locked it no longer
 * tells the layers apart.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;

namespace ListOfMaterial
{
    public partial class LockOrUnlockLayers
    {
        /// <summary>
        /// The names of the layers that are locked now.
        /// </summary>
        private static HashSet<string> LockedLayers(Database db, Editor ed)
        {
            var lockedLayers = new HashSet<string>();
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                var layerTable = (LayerTable)tr.GetObject(db.LayerTableId, OpenMode.ForRead);
                foreach (ObjectId id in layerTable)
                {
                    var layer = (LayerTableRecord)tr.GetObject(id, OpenMode.ForRead);
                    if (layer.IsLocked) lockedLayers.Add(layer.Name);
                }
                tr.Commit();
            }
            return lockedLayers;
        }

        /// <summary>
        /// Locks every layer not in lockedLayers (lockLayers true), or unlocks those in it (false).
        /// </summary>
        private static void LockUnlockLayers(Database db, Editor ed, HashSet<string> lockedLayers, bool lockLayers)
        {
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                var layerTable = (LayerTable)tr.GetObject(db.LayerTableId, OpenMode.ForRead);
                foreach (ObjectId id in layerTable)
                {
                    var layer = (LayerTableRecord)tr.GetObject(id, OpenMode.ForRead);
                    // Only layers whose state must change are opened for write. With lockLayers
                    // true, a recorded layer is skipped. With false, an unrecorded one is skipped,
                    // so a layer that was unlocked to begin with is never touched.
                    if (lockedLayers.Contains(layer.Name) == lockLayers) continue;
                    layer.UpgradeOpen();
                    layer.IsLocked = lockLayers;
                }
                tr.Commit();
            }
            ed.Regen();
        }
    }
}
