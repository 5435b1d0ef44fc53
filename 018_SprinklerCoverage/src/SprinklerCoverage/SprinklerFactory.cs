/*
 * Collects every copy of a picked sprinkler block inside its room and wraps each one in a
 * PendentSprinkler. SelectOnScreen asks for one sprinkler block and finds the room outline around
 * its insertion point, or has the user draw one. CreateList then zooms to that outline and selects
 * the blocks with the same name that cross it. Sprinklers with a nonzero Z are moved to Z = 0 once
 * the user agrees. A transaction must already be active on the drawing, because the block
 * references are opened through the top transaction and stay owned by it.
 */
using System.Collections.Generic;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using SprinklerCoverage.Sprinkler;

namespace SprinklerCoverage;

public class SprinklerFactory
{

    #region Static Methods

    public static List<PendentSprinkler>? SelectOnScreen()
    {
        // Null here means the user cancelled the pick, and it is turned into an exception.
        BlockReference? sprinklerBlkRef = GetBlockRef();
        if (sprinklerBlkRef == null)
            throw new System.Exception("sprinkler block reference is null");

        Polyline polyline = new Polyline();
        try
        {
            // Any exception from the automatic wall and soffit search sends control to the catch,
            // where the user draws the outline instead.
            polyline = Design_Assistant.FindWallsAndSoffit.GetWallsAndSoffitbyClick(sprinklerBlkRef.Position);
        }
        catch
        {
            // if wal and soffit are not found, create a new room boundary helper
            var rw = RoomWalls.Create();
            if (rw == null)
                return null; // this is the way is user presses ECS
            polyline = (Polyline)rw;
        }

        // The picked sprinkler only supplies the outline and the block reference. CreateList
        // builds a new list from the selection, so the picked block appears in it as a new
        // PendentSprinkler.
        var list = SprinklerFactory.CreateList(new PendentSprinkler(polyline, sprinklerBlkRef));

        // Each sprinkler receives the full list, itself included, once all of them exist.
        foreach (var item in list)
            item.SetNeighburs(list);

        return list;
    }

    static BlockReference? GetBlockRef()
    {
        Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
        Transaction tr = ed.Document.Database.TransactionManager.TopTransaction;
        if (tr == null) throw new System.Exception("opperation must be in transaction scope!");

        var options = new PromptEntityOptions("\n" + "Select sprinkler:");
        options.SetRejectMessage("\nOnly blocks accepted");
        // Exact match is on, so only BlockReference itself is accepted, not classes derived from
        // it.
        options.AddAllowedClass(typeof(BlockReference), true);
        options.AllowObjectOnLockedLayer = true;
        var result = ed.GetEntity(options);
        if (result.Status != Autodesk.AutoCAD.EditorInput.PromptStatus.OK)
            return null;

        return tr.GetObject(result.ObjectId, OpenMode.ForRead) as BlockReference;

    }

    public static List<PendentSprinkler>? CreateList(PendentSprinkler sprinkler)
    {
        // Crossing-polygon selection only finds objects visible in the current view, so the view
        // is fitted to the outline first.
        Zoom.ZoomExtents(sprinkler.WallPolyline);

        var selectedSprinklers = SprinklerFactory.GetSprinklersInPolyline
                (sprinkler.BlockRef, sprinkler.WallPolyline);

        if (selectedSprinklers == null)
            throw new System.Exception("No sprinkler found in room");
 
        // The transaction comes from the database of the first selected id. It must be the
        // caller's open transaction, which then owns the opened blocks.
        Transaction tr = selectedSprinklers[0].Database.TransactionManager.TopTransaction;
        if (tr == null)
            throw new System.Exception("opperation must be in transaction scope!");

        List<PendentSprinkler> list = new();
        foreach (ObjectId imsex in selectedSprinklers)
        {
            BlockReference block = tr.GetObject(imsex, OpenMode.ForRead) as BlockReference;
            list.Add(new PendentSprinkler(sprinkler.WallPolyline, block));
        }
        return list;
    }

    static ObjectIdCollection? GetSprinklersInPolyline(BlockReference sprinklerBlkref, Polyline roomPolyline)
    {
        Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
        string blockName = string.Empty;

        using (OpenCloseTransaction tr = ed.Document.Database.TransactionManager.StartOpenCloseTransaction())
        {
            // Dynamic block instances may point to an anonymous definition, so the filter must use
            // the base definition's name plus its anonymous names to match every variant.
            if (!sprinklerBlkref.IsDynamicBlock)
                blockName = sprinklerBlkref.Name;
            else
            {
                ObjectId objectId = sprinklerBlkref.DynamicBlockTableRecord;
                var baseBtr = (BlockTableRecord)objectId.GetObject(OpenMode.ForRead);
                blockName = baseBtr.Name;
                // Anonymous block names start with '*', which is a wildcard in filters, so each
                // name gets a backquote in front to match it literally. The names are joined by
                // commas so that any one of them matches.
                foreach (ObjectId anonId in baseBtr.GetAnonymousBlockIds())
                    blockName += ",`" + ((BlockTableRecord)anonId.GetObject(OpenMode.ForRead)).Name;
            }

            // filter just the sprinkler object available in the polyline            
            var filter = new SelectionFilter(new TypedValue[]{
                new TypedValue ((int)DxfCode.Start ,"INSERT"),
                new TypedValue((int)DxfCode.BlockName ,blockName)
            });

            var colPoint3d = new Point3dCollection();
            // Only the vertices are used, so arc segments of the outline are treated as straight
            // chords.
            for (int i = 0; i < roomPolyline.NumberOfVertices; i++)
                colPoint3d.Add(roomPolyline.GetPoint3dAt(i));

            PromptSelectionResult selection;
            selection = ed.SelectCrossingPolygon(colPoint3d, filter);
            if (selection.Status != Autodesk.AutoCAD.EditorInput.PromptStatus.OK)
                return null;

            // The question is asked once, on the first block with a nonzero Z, and the answer
            // covers the rest. Answering No returns null before any block is changed.
            bool showOneMsg = false;
            foreach (ObjectId segment in selection.Value.GetObjectIds())
            {
                BlockReference blockRef = tr.GetObject(segment, OpenMode.ForRead) as BlockReference;
                if (blockRef.Position.Z != 0)
                {
                    if (!showOneMsg)
                    {
                        if (System.Windows.Forms.MessageBox.Show(
                            "one or more sprinklers have Z value. Set to 0?\nIf you chose No, program will close!",
                            "Error",
                            System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning) == System.Windows.Forms.DialogResult.No)
                            return null;

                        showOneMsg = true;
                    }

                    blockRef = tr.GetObject(segment, OpenMode.ForWrite) as BlockReference;
                    blockRef.Position = new Point3d(blockRef.Position.X, blockRef.Position.Y, 0);
                }

            }

            // The commit keeps the Z resets made through this transaction.
            tr.Commit();
            return new ObjectIdCollection(selection.Value.GetObjectIds());
        }
    }

    #endregion

}
