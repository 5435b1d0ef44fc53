/*
 * Sets the lineweight of every entity in the active drawing's model space, and of every entity
 * inside block definitions reached through block references, to the fixed 0.00 mm value rather
 * than ByLayer or ByBlock. The flow matches the other setZero commands: LayerUnlocker unlocks
 * locked layers and records frozen and off ones, model space is walked with ProcessEntity, and
 * LayerLocker relocks before the commit.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;

namespace PlanPrep
{
    public class ForceLineWeight
    {
        /// <summary>
        /// pm is advanced once per model-space entity, so nested block contents add work without
        /// adding progress steps.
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
        /// Unlike the width and thickness variants, no type test is made: any Entity on a visible,
        /// thawed layer is changed, block references included. Block contents are processed before
        /// the reference's own layer is checked. A reference on an off layer therefore still has
        /// its definition's entities changed, and a definition shared by several references is
        /// revisited once per reference.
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
            if (entity != null && !offLayers.Contains(entity.Layer) && !frozenLayers.Contains(entity.Layer))
            {
                entity.LineWeight = LineWeight.LineWeight000;
            }
        }

        /// <summary>
        /// Layer state is read once before any editing, so the skip lists reflect the drawing as it
        /// stood when the command began.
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

        /// <summary>
        /// Every layer record is opened for write, but only those whose ObjectId matches one
        /// returned by LayerUnlocker are locked again. Other layers keep whatever lock state they
        /// have.
        /// </summary>
        private static void LayerLocker(List<LayerTableRecord> lockedLayers, Database db)
        {
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                LayerTable lt = tr.GetObject(db.LayerTableId, OpenMode.ForRead) as LayerTable;
                foreach (ObjectId ltId in lt)
                {
                    LayerTableRecord ltr = tr.GetObject(ltId, OpenMode.ForWrite) as LayerTableRecord;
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
