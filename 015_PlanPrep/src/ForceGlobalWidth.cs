/*
 * Sets the global width of lightweight and old-style 2D polylines in the active drawing's model
 * space to zero. It also reaches polylines inside block definitions through block references.
 * setZero first calls LayerUnlocker, which unlocks each locked layer in its own committed
 * transaction and records which layers are frozen or off. It then walks model space, hands each
 * entity to the recursive ProcessEntity, relocks through LayerLocker and commits. Entities on
 * frozen or off layers are left unchanged, and the ProgressMeter is advanced once per top-level
 * model-space entity.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;

namespace PlanPrep
{
    public class ForceGlobalWidth
    {
        /// <summary>
        /// The caller supplies pm, which is stepped once per model-space entity but not for
        /// entities nested in blocks. Layers are unlocked before the walk because every entity is
        /// opened for write, which fails on a locked layer.
        /// </summary>
        public static void setZero(ProgressMeter pm)
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;

            // Unlock and track locked layers
            List<LayerTableRecord> lockedLayer = LayerUnlocker(db, out List<string> frozenLayers, out List<string> offLayers);

            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                BlockTable bt = tr.GetObject(db.BlockTableId, OpenMode.ForRead) as BlockTable;
                BlockTableRecord btr = tr.GetObject(bt[BlockTableRecord.ModelSpace], OpenMode.ForWrite) as BlockTableRecord;

                foreach (ObjectId objId in btr)
                {
                    pm.MeterProgress();
                    ProcessEntity(tr, objId, offLayers, frozenLayers);
                }

                // Relock layers
                LayerLocker(lockedLayer, db);

                tr.Commit();
            }
        }

        /// <summary>
        /// Recurses into the definition of every block reference before looking at the entity
        /// itself, so a block's contents are visited again for each reference to it, and nested
        /// references go deeper. Example: a reference on an off layer whose definition holds a
        /// polyline on a visible layer gets no change itself, yet that polyline is zeroed, and the
        /// change shows in every reference to the block.
        /// </summary>
        static void ProcessEntity(Transaction tr, ObjectId objId, List<string> offLayers, List<string> frozenLayers)
        {
            Entity entity = tr.GetObject(objId, OpenMode.ForWrite) as Entity;
            BlockReference blockRef = entity as BlockReference;
            if (blockRef != null)
            {
                BlockTableRecord blockDef = tr.GetObject(blockRef.BlockTableRecord, OpenMode.ForRead) as BlockTableRecord;
                foreach (ObjectId innerObjId in blockDef)
                {
                    ProcessEntity(tr, innerObjId, offLayers, frozenLayers);
                }
            }
            // The test uses the entity's own layer name against the lists gathered by
            // LayerUnlocker. Objects that are neither Polyline nor Polyline2d fall through
            // unchanged.
            if (entity != null && !offLayers.Contains(entity.Layer) && !frozenLayers.Contains(entity.Layer))
            {
                Polyline plLine = entity as Polyline;
                if (plLine != null)
                {
                    plLine.ConstantWidth = 0.0;
                    return;
                }

                Polyline2d p2dLine = entity as Polyline2d;
                if (p2dLine != null)
                {
                    p2dLine.ConstantWidth = 0.0;
                    return;
                }

                return;
            }
        }

        /// <summary>
        /// Returns the layers it unlocked so that LayerLocker can restore them. Frozen and off
        /// layers are only recorded by name, and their state is not changed.
        /// </summary>
        private static List<LayerTableRecord> LayerUnlocker(Database db, out List<string> frozenLayers, out List<string> offLayers)
        {
            frozenLayers = new List<string>();
            offLayers = new List<string>();
            List<LayerTableRecord> lockedLayer = new List<LayerTableRecord>();

            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                LayerTable lt = (LayerTable)tr.GetObject(db.LayerTableId, OpenMode.ForRead);
                foreach (ObjectId ltId in lt)
                {
                    LayerTableRecord ltr = (LayerTableRecord)tr.GetObject(ltId, OpenMode.ForRead);
                    if (ltr.IsLocked)
                    {
                        tr.GetObject(ltId, OpenMode.ForWrite);
                        ltr.IsLocked = false;
                        lockedLayer.Add(ltr);
                    }

                    if (ltr.IsFrozen)
                    {
                        frozenLayers.Add(ltr.Name);
                    }

                    if (ltr.IsOff)
                    {
                        offLayers.Add(ltr.Name);
                    }
                }
                tr.Commit();
            }
            return lockedLayer;
        }

        private static void LayerLocker(List<LayerTableRecord> lockedLayers, Database db)
        {
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                LayerTable lt = tr.GetObject(db.LayerTableId, OpenMode.ForRead) as LayerTable;
                foreach (ObjectId ltId in lt)
                {
                    LayerTableRecord ltr = tr.GetObject(ltId, OpenMode.ForWrite) as LayerTableRecord;
                    // Matching compares the ObjectIds of the records from LayerUnlocker with
                    // the ids of the ones opened here.
                    if (lockedLayers.Any(l => l.ObjectId == ltId))
                    {
                        ltr.IsLocked = true;
                    }
                }
                tr.Commit();
            }
        }
    }
}
