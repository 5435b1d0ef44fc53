/*
 * Sets the extrusion thickness of points, arcs, circles, lightweight and 2D polylines, lines,
 * single-line text and 2D solids to zero. This covers the active drawing's model space and the
 * insides of block definitions reached through block references. setZero unlocks locked layers and
 * gathers frozen and off layer names through LayerUnlocker, then walks model space with the
 * recursive ProcessEntity in one transaction. It relocks through LayerLocker before committing.
 * Entities on frozen or off layers, and entity types not in that list, keep their thickness.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;

namespace PlanPrep
{
    class ForceThickness
    {
        /// <summary>
        /// Each top-level model-space entity advances pm once, however many nested entities its
        /// block holds.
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
        /// Block references are expanded first, into their definitions and any nested references,
        /// and only then is the reference's own layer tested. So a definition's entities are zeroed
        /// even when the reference lies on an off layer, and they are revisited once for each
        /// reference to the same block.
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
            // Each type is tried in turn, and the first match is zeroed and returns. Example: a
            // Line on a visible layer matches none of DBPoint, Arc, Circle, Polyline or
            // Polyline2d, reaches the Line test, has Thickness set to 0.0 and returns. An MText
            // object passes every test and is left as it was.
            if (entity != null && !offLayers.Contains(entity.Layer) && !frozenLayers.Contains(entity.Layer))
            {
                DBPoint plPoint = entity as DBPoint;
                if (plPoint != null)
                {
                    plPoint.Thickness = 0.0;
                    return;
                }

                Arc plArc = entity as Arc;
                if (plArc != null)
                {
                    plArc.Thickness = 0.0;
                    return;
                }

                Circle plCircle = entity as Circle;
                if (plCircle != null)
                {
                    plCircle.Thickness = 0.0;
                    return;
                }


                Polyline plLine = entity as Polyline;
                if (plLine != null)
                {
                    plLine.Thickness = 0.0;
                    return;
                }

                Polyline2d p2dLine = entity as Polyline2d;
                if (p2dLine != null)
                {
                    p2dLine.Thickness = 0.0;
                    return;
                }

                Line line = entity as Line;
                if (line != null)
                {
                    line.Thickness = 0.0;
                    return;
                }

                DBText text = entity as DBText;
                if (text != null)
                {
                    text.Thickness = 0.0;
                    return;
                }

                Solid solid = entity as Solid;
                if (solid != null)
                {
                    solid.Thickness = 0.0;
                    return;
                }
                return;
            }
        }


        /// <summary>
        /// Unlocking happens in its own committed transaction so that the later write-open of
        /// entities on those layers succeeds. The returned records are used only for their
        /// ObjectIds.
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
        /// Runs while setZero's transaction is still open and relocks just the layers whose
        /// ObjectId appears in lockedLayers. Any other layer keeps whatever lock state it has.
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
