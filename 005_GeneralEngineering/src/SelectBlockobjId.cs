/*
 * Lets the user pick a rectangular window in the active drawing and then collects pipe lines or
 * block references from inside it. The constructor prompts for two corners at once and stores them
 * in windowPoint, with isNull reporting whether the prompt was completed. GetPipes and
 * GetCommonBlocksInWindow each run one crossing-window selection with a type or layer filter.
 * GetBlocks is interactive instead: the user picks one sample block per round, every same-named
 * reference fully inside the window is selected and hidden, and pressing Enter ends the rounds,
 * restores visibility and returns all collected references. Each selection method indexes
 * windowPoint[0] and windowPoint[1], so the corners must have been picked.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using PelnoFen.Enums;
using static Design_Assistant.Extensions;
using Line = Autodesk.AutoCAD.DatabaseServices.Line;

// ReSharper disable CheckNamespace

namespace GeneralEngineering
{
    public class SelectBlockobjId
    {
        public ObjectIdCollection BlkobjectIds = new ObjectIdCollection();
        public bool isNull;
        public ObjectIdCollection PipeObjectIds = new ObjectIdCollection();

        /// <summary>
        /// Holds the first and the second picked corner in pick order, or null when either corner
        /// prompt did not end with OK.
        /// </summary>
        public Point3dCollection windowPoint;

        public SelectBlockobjId()
        {
            var doc = Application.DocumentManager.MdiActiveDocument;
            var db = doc.Database;
            var ed = doc.Editor;
            // CornerPoints prompts the user, so constructing this class waits on interactive
            // input.
            windowPoint = CornerPoints(doc);
            // Each selection method indexes windowPoint directly, so callers check this flag
            // before calling them.
            isNull = windowPoint == null;
        }

        public IEnumerable<Line> GetPipes()
        {
            var doc = Application.DocumentManager.MdiActiveDocument;

            var pipes = new List<Line>();
            try
            {
                var db = doc.Database;
                var ed = doc.Editor;

                // Matches LINE entities only, on either of the two pipe layers; the comma in a
                // layer filter value separates alternative names.
                var BlkSelFilter =
                    new SelectionFilter(new[]
                    {
                        new TypedValue((int)DxfCode.Start, "LINE"),
                        new TypedValue((int)DxfCode.LayerName,
                            $"{BRAVOTRALayers.WetPipe},{BRAVOTRALayers.DryPipe}")
                    });

                // A crossing window takes lines that lie inside the rectangle or cross its edge.
                var resultBlk = ed.SelectCrossingWindow(windowPoint[0], windowPoint[1], BlkSelFilter);

                // The editor reports Error when nothing matches the filter, and that case yields
                // an empty list.
                if (resultBlk.Status == PromptStatus.Error) return new List<Line>();

                using (var transaction = doc.Database.TransactionManager.StartTransaction())
                {
                    foreach (var Objid in resultBlk.Value.GetObjectIds())
                        pipes.Add(transaction.GetObject(Objid, OpenMode.ForWrite) as Line);

                    transaction.Commit();
                }

                return pipes;
            }
            catch (Exception e)
            {
                throw;
            }
        }


        /// <summary>
        /// Returns block references inside or crossing the window whose TrueName matches any entry
        /// in blockNames, ignoring case, so "Valve" matches a block named "VALVE".
        /// </summary>
        public IEnumerable<BlockReference> GetCommonBlocksInWindow(List<string> blockNames)
        {
            var doc = Application.DocumentManager.MdiActiveDocument;
            var db = doc.Database;
            var ed = doc.Editor;

            var filter =
                new SelectionFilter(new[]
                {
                    new TypedValue((int)DxfCode.Start, "INSERT")
                });

            var result =
                ed.SelectCrossingWindow(windowPoint[0], windowPoint[1], filter);

            if (result.Status == PromptStatus.Error) return new List<BlockReference>();

            var blocks = new List<BlockReference>();

            using (var transaction = db.TransactionManager.StartTransaction())
            {
                foreach (var selectedObject in result.Value)
                {
                    // Null entries in the selection set are skipped.
                    if (selectedObject == null) continue;

                    var blk = transaction.GetObject(selectedObject.ObjectId, OpenMode.ForWrite) as BlockReference;

                    if (blk == null) continue;

                    var name = blk.TrueName();

                    if (blockNames.Contains(name,
                        StringComparer.OrdinalIgnoreCase)) blocks.Add(blk);
                }
            }

            return blocks;
        }


        /// <summary>
        /// The crossing selection here only decides whether to return an empty list early; the
        /// returned blocks come from the interactive rounds in CreateBlkObjIDCollection, and null
        /// means the user cancelled.
        /// </summary>
        public IEnumerable<BlockReference> GetBlocks()
        {
            var doc = Application.DocumentManager.MdiActiveDocument;
            try
            {
                var db = doc.Database;
                var ed = doc.Editor;

                var BlkSelFilter =
                    new SelectionFilter(new[]
                    {
                        new TypedValue((int)DxfCode.Start, "INSERT")
                    });

                var resultBlk =
                    ed.SelectCrossingWindow(windowPoint[0], windowPoint[1],
                        BlkSelFilter);
                if (resultBlk.Status == PromptStatus.Error)
                    return new List<BlockReference>();

                var ObjIdsBlk = CreateBlkObjIDCollection(windowPoint);
                // Null, which signals a cancel, is passed on unchanged, so callers must tell it
                // apart from an empty list.
                if (ObjIdsBlk == null) return null;
                var blocks = new List<BlockReference>();

                using (var transaction = doc.Database.TransactionManager.StartTransaction())
                {
                    foreach (var Objid in ObjIdsBlk)
                        blocks.Add(transaction.GetObject(Objid, OpenMode.ForWrite) as BlockReference);
                    transaction.Commit();
                }

                return blocks;
            }
            catch (Exception e)
            {
                throw;
            }
        }

        /// <summary>
        /// Repeats CreateSelectionSet until it returns an empty set, hiding each round's matches
        /// and gathering their ids; a cancel returns null.
        /// </summary>
        private IEnumerable<ObjectId>
            CreateBlkObjIDCollection(Point3dCollection windowPoint)
        {
            var ObjIds = new List<ObjectId>();
            //Here I hide the block as I click on each block.. Once I am done, I'll make them visible again
            try
            {
                var blkObjectIds = new ObjectIdCollection();
                while (true)
                {
                    var selection = CreateSelectionSet(windowPoint);
                    if (selection == null)
                    {
                        // Visibility is restored for everything hidden so far, so a cancel does
                        // not leave blocks invisible.
                        Show(blkObjectIds, true);
                        return null;
                    }

                    // An empty set comes from the user pressing Enter at the block prompt and ends
                    // the rounds.
                    if (selection.Count == 0) break;

                    var ids = new ObjectIdCollection(selection.GetObjectIds());
                    Show(ids, false); //This function make them disable visibiltiy
                    foreach (ObjectId id in ids) blkObjectIds.Add(id);
                }

                // Hiding only lasts for the rounds; all collected blocks are shown again before
                // their ids are returned.
                Show(blkObjectIds, true);
                foreach (ObjectId id in blkObjectIds) ObjIds.Add(id);
                return ObjIds;
            }
            catch (Exception e)
            {
                throw;
            }
        }


        /// <summary>
        /// Runs one pick round: null on cancel or when the picked object cannot be read, an empty
        /// set on Enter, otherwise every reference of the picked block's name that lies fully
        /// inside the window.
        /// </summary>
        private SelectionSet CreateSelectionSet(Point3dCollection windowPoint)
        {
            var doc = Application.DocumentManager.MdiActiveDocument;
            var ed = doc.Editor;
            var db = doc.Database;
            try
            {
                var ptEntOps = new PromptEntityOptions("\nSelect Blocks");
                ptEntOps.SetRejectMessage("\nNot a valid object type");
                // With exact matching, only BlockReference itself is accepted and classes derived
                // from it are rejected.
                ptEntOps.AddAllowedClass(typeof(BlockReference), true);
                // AllowNone lets Enter return None, which this method turns into the empty set
                // that ends the caller's loop.
                ptEntOps.AllowNone = true;

                var result = ed.GetEntity(ptEntOps);
                if (result.Status == PromptStatus.Cancel) return null;

                if (result.Status == PromptStatus.None)
                    return SelectionSet.FromObjectIds(new ObjectId[0]); // Empty collection

                using (var tr = db.TransactionManager.StartOpenCloseTransaction())
                {
                    string blkName;
                    try
                    {
                        var bd = tr.GetObject(result.ObjectId, OpenMode.ForRead) as BlockReference;
                        blkName = bd.TrueName();
                        var layerName = bd.Layer;
                    }
                    catch (Autodesk.AutoCAD.Runtime.Exception e)
                    {
                        ed.WriteMessage("Casting Issue " + e.Message);
                        return null;
                    }

                    // Selects only INSERT entities whose block name equals the picked block's
                    // name.
                    var acSelFtr_AA = new TypedValue[2];
                    acSelFtr_AA.SetValue(new TypedValue((int)DxfCode.Start, "insert"), 0);
                    acSelFtr_AA.SetValue(new TypedValue((int)DxfCode.BlockName, blkName), 1);
                    var filter = new SelectionFilter(acSelFtr_AA);

                    // Records the current view corners so the view can be restored after the
                    // selection.
                    var screenCoordinate = NSVLibUtils.ScreenSizeUtils.GetScreenCoordinate(doc);

                    var point1 = windowPoint[0];
                    var point2 = windowPoint[1];

                    dynamic acadApp = Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication;

                    // Editor window selections only find entities in the current view, so the view
                    // is zoomed to the window before selecting.
                    acadApp.ZoomWindow(new[]
                    {
                        point1.X,
                        point1.Y,
                        0.0
                    }, new[]
                    {
                        point2.X,
                        point2.Y,
                        0.0
                    });
                    // SelectWindow, unlike a crossing window, takes only blocks lying entirely
                    // inside the rectangle.
                    var ss = ed.SelectWindow(point1, point2, filter);

                    // The saved screen corners replace the window corners so the second zoom
                    // returns the user to the earlier view.
                    point1 = screenCoordinate[0];
                    point2 = screenCoordinate[1];

                    acadApp.ZoomWindow(new[]
                    {
                        point1.X,
                        point1.Y,
                        0.0
                    }, new[]
                    {
                        point2.X,
                        point2.Y,
                        0.0
                    });

                    tr.Commit();
                    // If the selection did not succeed, the method prompts again by calling itself
                    // instead of returning.
                    return ss.Status == PromptStatus.OK ? ss.Value : CreateSelectionSet(windowPoint);
                }
            }
            catch (Exception e)
            {
                throw;
            }
        }


        /// <summary>
        /// Sets Visible on every listed entity; the cast throws if an id is not an entity.
        /// </summary>
        public static void Show(ObjectIdCollection objIDs, bool condition)
        {
            var doc = Application.DocumentManager.MdiActiveDocument;
            var ed = doc.Editor;
            var db = doc.Database;

            using (var tr = db.TransactionManager.StartTransaction())
            {
                foreach (ObjectId id in objIDs)
                {
                    var ent = (Entity)tr.GetObject(id, OpenMode.ForWrite);
                    ent.Visible = condition;
                }

                // Queues a redraw so the visibility change appears while the user is still
                // picking.
                db.TransactionManager.QueueForGraphicsFlush();
                tr.Commit();
            }
        }

        /// <summary>
        /// Returns both corners in pick order, or null as soon as either prompt ends with a status
        /// other than OK.
        /// </summary>
        private Point3dCollection CornerPoints(Document doc)
        {
            var ed = doc.Editor;


            var pPtOpts = new PromptPointOptions("Pick first corner of area you want to get VELRIVIO");

            PromptPointResult pPtRes;
            pPtRes = ed.GetPoint(pPtOpts);

            if (pPtRes.Status != PromptStatus.OK)
                return null; // Parameter-set incomplete


            // Use the start point as the base point for the second point
            var fromPoint = pPtRes.Value;

            // Giving the first point as base draws a rectangle from it while the user picks the
            // opposite corner.
            var pPtOps2 = new PromptCornerOptions("pick second corner of area you want to get VELRIVIO", fromPoint);

            var pPtRes2 = ed.GetCorner(pPtOps2);
            if (pPtRes2.Status != PromptStatus.OK)
                return null; // Parameter-set incomplete

            var toPoint = pPtRes2.Value;

            var returnVal = new Point3dCollection();
            returnVal.Add(fromPoint);
            returnVal.Add(toPoint);

            return returnVal;
        }
    }
}
