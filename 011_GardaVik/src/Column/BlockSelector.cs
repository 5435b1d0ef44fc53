/*
 * Turns a user's pick of a closed lightweight polyline or a block reference into a list of new
 * axis-aligned rectangle polylines, each built from an entity's geometric extents by
 * StandardColumnCreator. A picked polyline can widen to every polyline on its layer whose segment
 * lengths match it, and a picked block can widen to every reference of the chosen block name,
 * including ones nested inside other blocks. Each "Select Similar" choice comes from a Yes/No
 * keyword prompt. The editor and database are always taken from the active document, so calls must
 * run while a drawing is active.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using NSVLibUtils;
using NSVLibUtils.Forms;
using System;
using System.Collections.Generic;


namespace GardaVik.Column
{
    internal static class BlockSelector
    {
        /// <summary>
        /// Returns null for a keyword, a cancel or a failed block pick, and sets showForm only when
        /// the "Show form" keyword is taken; when a rectangle is found the list is returned with at
        /// least one item.
        /// </summary>
        public static List<Polyline> SelectRawColumns(out PromptStatus status, bool enableshowForm, out bool showForm , string objectMessage = "column")
        {
            showForm = false;
            // Column Selection Code begins here
            status = PromptStatus.None;
            List<Polyline> polylines = new List<Polyline>();
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            PromptEntityOptions promptSelectBlk = new PromptEntityOptions($"\nSelect a {objectMessage} or:");
            if (enableshowForm)
            {
                promptSelectBlk.Keywords.Add("Show form");
                promptSelectBlk.AppendKeywordsToMessage = true;
                promptSelectBlk.Keywords[0].Enabled = true; // 'Show form' default enabled
            }
            
            promptSelectBlk.SetRejectMessage("\nOnly LWPOLYLINE and BLOCK accepted!");
            // The true argument makes each allowed class an exact match, so only lightweight
            // polylines and block references pass the pick filter.
            promptSelectBlk.AddAllowedClass(typeof(Polyline), true);
            promptSelectBlk.AddAllowedClass(typeof(BlockReference), true);
            PromptEntityResult enresSelectColumn = ed.GetEntity(promptSelectBlk);

            if (enresSelectColumn.Status == PromptStatus.Keyword)
            {
                status = PromptStatus.Keyword;
                showForm = true;
                return null;
            }
            if (enresSelectColumn.Status != PromptStatus.OK)
            {
                status = PromptStatus.Cancel;
                return null;
            }
            // An open-close transaction is used for read-only access here; it is committed only
            // when the code falls through without returning a list.
            using (var tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartOpenCloseTransaction())
            {
                Entity ent = tr.GetObject(enresSelectColumn.ObjectId, OpenMode.ForRead) as Entity;
                if (ent is Polyline polyline)
                {
                    polylines = SelectRawPolylines(polyline);
                    if (polylines.Count > 0)
                    {
                        return polylines;
                    }
                }
                else if (ent is BlockReference)
                {
                    // Re-picks at the same point without prompting again, so the nested entity
                    // path under the user's original click is resolved without a second click.
                    PromptNestedEntityOptions nestedblockSelOptions = new PromptNestedEntityOptions("")
                    {
                        UseNonInteractivePickPoint = true,
                        NonInteractivePickPoint = enresSelectColumn.PickedPoint
                    };
                    PromptNestedEntityResult nestedBlock = ed.GetNestedEntity(nestedblockSelOptions);
                    if (nestedBlock.Status != PromptStatus.OK)
                    {
                        return null;
                    }
                    SelectBlockForm selectBlockForm = new SelectBlockForm(nestedBlock as PromptNestedEntityResult,
                        "Select Block From Drawing", "Confirm Selection", "Block Selector");
                    selectBlockForm.ShowDialog();
                    if (!selectBlockForm.OK)
                    {
                        ed.WriteMessage($"\nNo {objectMessage} selected!");
                        status = PromptStatus.Cancel;
                        return null;
                    }

                    // Stays ObjectId.Null if no id from the form is a reference whose Name equals
                    // the chosen block name.
                    ObjectId blkRefId = ObjectId.Null;
                    if (selectBlockForm.ObjectIds != null)
                    {
                        if (selectBlockForm.ObjectIds.Count > 0)
                        {
                            foreach (var item in selectBlockForm.ObjectIds)
                            {
                                BlockReference blkToCreateFrom = tr.GetObject(item, OpenMode.ForRead) as BlockReference;
                                // Picks the first reference in the form's id list whose name
                                // matches; later matches are not looked at.
                                if (blkToCreateFrom != null && blkToCreateFrom.Name == selectBlockForm.SelectedBlockName)
                                {
                                    blkRefId = item;
                                    break;
                                }
                            }
                        }

                        //Only verify similar blocks once ask user if he wish to do so.
                        var selectSimilar = SelectSimilarColumns(ed);
                        if (selectSimilar)
                        {
                            // Can come back null when no block in the drawing matches, so an empty
                            // list is used instead for the count check below.
                            polylines = SelectSimilarBlockColumns(selectBlockForm.SelectedBlockName) ?? new List<Polyline>();
                        }
                        else
                        {
                            
                            try
                            {
                                // BlockBoundingBox builds the single rectangle from the chosen
                                // reference using the transform the form returns.
                                var _polyline = BlockBoundingBox.StandardPolylineCreator(tr, blkRefId, selectBlockForm.Transform);
                                if (_polyline != null)
                                {
                                    polylines.Add(_polyline);
                                }
                            }
                            catch (Exception)
                            {
                                ed.WriteMessage($"\nError while creating a single bounding box for {objectMessage}!");
                                return null;
                            }
                        }
                    }
                    // Reached with an empty list when the form returns no ids, which then falls
                    // through to the null return below.
                    if (polylines.Count > 0)
                    {
                        status = PromptStatus.OK;
                        return polylines;
                    }
                }
                tr.Commit();
            }
            return null;
        }


        /// <summary>
        /// Loops until at least one rectangle is collected; each pass re-asks "Select Similar" for
        /// the same polyline.
        /// </summary>
        private static List<Polyline> SelectRawPolylines(Polyline selectedPolyline)
        {
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            using (var tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartOpenCloseTransaction())
            {
                List<Polyline> delSelectedPolylines = new List<Polyline>();
                while (true)
                {
                    //check if polyline selected is closed.
                    if (!IsSelectedPolylineValid(selectedPolyline))
                    {
                        ed.WriteMessage("\nSelected polyline must be a closed polyline!");
                        // Returns the list as it stands when the polyline is open, which is empty
                        // on the first pass, so the caller sees no columns.
                        return delSelectedPolylines;
                    }

                    if (SelectSimilarColumns(ed))
                    {

                        List<Polyline> similarColumns = GetSimilarColumnAsPolyline(selectedPolyline, ed, tr);

                        foreach (var item in similarColumns)
                        {
                            var pl = StandardColumnCreator(item);
                            delSelectedPolylines.Add(pl);
                        }
                    }
                    else
                    {
                        var pl = StandardColumnCreator(selectedPolyline);
                        delSelectedPolylines.Add(pl); 
                    }

                    if (delSelectedPolylines.Count > 0)
                    {
                        break;
                    }
                }
                return delSelectedPolylines;
            }
        }

        /// <summary>
        /// Accepts a polyline whose Closed flag is set, or one whose first and last vertices
        /// coincide, which covers shapes drawn closed by hand without the flag.
        /// </summary>
        private static bool IsSelectedPolylineValid(Polyline selectedPolyline)
        {
            if (selectedPolyline.Closed)
            {
                
                return true;
            }
            // NumberOfVertices - 1 is the index of the last vertex.
            if (selectedPolyline.GetPoint3dAt(0).Equals(selectedPolyline.GetPoint3dAt(selectedPolyline.NumberOfVertices - 1)))
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Returns a new, non-database-resident four-vertex closed rectangle over the entity's
        /// extents, with the Z values dropped. For extents (0,0)-(4,2) the vertices are (0,0),
        /// (4,0), (4,2), (0,2), counter-clockwise from the lower-left corner.
        /// </summary>
        private static Polyline StandardColumnCreator(Entity rawEntity, Matrix3d? transform = null)
        {
            Extents3d extents = rawEntity.GeometricExtents;
            Point3d minPoint = extents.MinPoint;
            Point3d maxPoint = extents.MaxPoint;
            // Only the two corner points are transformed, not the whole extents box.
            if (transform != null)
            {
                minPoint = minPoint.TransformBy((Matrix3d)transform);
                maxPoint = maxPoint.TransformBy((Matrix3d)transform);
            }

            // The min and max are sorted again on each axis because a transform such as a mirror
            // can swap which corner is smaller; for corners (4,2) and (0,0) this still gives p1
            // (0,0) and p2 (4,2).
            Point2d p1 = new Point2d(minPoint.X < maxPoint.X ? minPoint.X : maxPoint.X,
                minPoint.Y < maxPoint.Y ? minPoint.Y : maxPoint.Y);
            Point2d p2 = new Point2d(minPoint.X > maxPoint.X ? minPoint.X : maxPoint.X,
                minPoint.Y > maxPoint.Y ? minPoint.Y : maxPoint.Y);
            Polyline polyline = new Polyline();
            polyline.AddVertexAt(0, p1, 0, 0, 0);
            polyline.AddVertexAt(1, new Point2d(p2.X, p1.Y), 0, 0, 0);
            polyline.AddVertexAt(2, p2, 0, 0, 0);
            polyline.AddVertexAt(3, new Point2d(p1.X, p2.Y), 0, 0, 0);
            polyline.Closed = true;
            return polyline;
        }

        private static List<Polyline> GetSimilarColumnAsPolyline(Polyline selectedPolyline, Editor ed, Transaction tr)
        {
            // DXF group 0 restricts the selection to lightweight polylines and group 8 to the
            // layer of the picked one, so similar shapes on other layers are never found.
            TypedValue[] typedValue =
            {
                new TypedValue(0, "LWPOLYLINE"),
                new TypedValue(8, selectedPolyline.Layer)
            };
            SelectionFilter selectionFilter = new SelectionFilter(typedValue);
            
            ObjectId[] foundIds = ed.SelectAll(selectionFilter).Value.GetObjectIds();
            ObjectIdCollection itemObjectIds = new ObjectIdCollection(foundIds);
            List<Polyline> selectedItems = new List<Polyline>();
            foreach (ObjectId item in foundIds)
            {
                Polyline polyline = tr.GetObject(item, OpenMode.ForRead) as Polyline;
                // The picked polyline, if it lies in the drawing, matches itself, so it is
                // normally part of the result.
                if (!IsColumnSimilar(polyline, selectedPolyline))
                {
                    itemObjectIds.Remove(item);
                }
                else
                {
                    selectedItems.Add(polyline);
                }
            }
            return selectedItems;
        }

        /// <summary>
        /// Two polylines are similar when the vertex count, total length and each segment length
        /// are exactly equal, compared by ==. Position and rotation are ignored, so a 2x1 rectangle
        /// matches another 2x1 rectangle anywhere, whichever way it is turned.
        /// </summary>
        private static bool IsColumnSimilar(Polyline selectedPolyline, Polyline samplePolyline)
        {
            //Compare based on vertices. If vertices count does not match, do not proceed further.
            if (selectedPolyline.NumberOfVertices == samplePolyline.NumberOfVertices &&
                selectedPolyline.Length == samplePolyline.Length)
            {
                // Closed polylines have a segment from the last vertex back to the first, so four
                // vertices give four segments; if either is open, only three are compared.
                int segmentCount = selectedPolyline.Closed && samplePolyline.Closed
                    ? samplePolyline.NumberOfVertices
                    : samplePolyline.NumberOfVertices - 1;
                for (int i = 0; i < segmentCount; i++)
                {
                    if (selectedPolyline.GetLineSegmentAt(i).Length != samplePolyline.GetLineSegmentAt(i).Length)
                    {
                        return false;
                    }
                }
                return true;
            }
            return false;
        }

        /// <summary>
        /// Returns false for a cancel or any non-OK result, so a cancel here acts the same as
        /// answering No.
        /// </summary>
        private static bool SelectSimilarColumns(Editor ed)
        {
            PromptKeywordOptions pKeyOpts = new PromptKeywordOptions("");
            pKeyOpts.Message = "\nSelect Similar ?";
            pKeyOpts.Keywords.Add("Yes");
            pKeyOpts.Keywords.Add("No");
            pKeyOpts.Keywords.Default = "Yes";
            PromptResult pKeyRes = ed.GetKeywords(pKeyOpts);
            if (pKeyRes.Status != PromptStatus.OK)
            {
                return false;
            }
            if (pKeyRes.StringResult == "Yes")
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// To select similar block selected. The block should match on name.
        /// </summary>
        /// <param name="blkName"> Block Name</param>
        /// <returns></returns>
        private static List<Polyline> SelectSimilarBlockColumns(string blkName)
        {
            // Matches references by name across the whole drawing, not only in the current
            // selection.
            List<Polyline> similarBlockColumns = new List<Polyline>();
            TypedValue[] filterValues =
            {
                new TypedValue(0, "INSERT")
            };
            SelectionFilter filter = new SelectionFilter(filterValues);
            // SelectAll with this filter gathers every block reference in the drawing.
            PromptSelectionResult selectionResult = Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(filter);

            if (selectionResult.Status == PromptStatus.OK)
            {
                using (Transaction tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
                {

                    foreach (ObjectId entSelId in selectionResult.Value.GetObjectIds())
                    {
                        BlockReference blkRef = tr.GetObject(entSelId, OpenMode.ForRead) as BlockReference;

                        // TrueName comes from NSVLibUtils and is compared against the name chosen
                        // in the form; references that don't match are searched for nested matches
                        // instead.
                        if (blkRef.TrueName() == blkName) //block selected by user
                        {
                            similarBlockColumns.Add(StandardColumnCreator(blkRef));
                        }
                        else
                        {
                            var bbox = NestedBoundingBox(blkRef, blkName, tr);
                            if (bbox.Count > 0)
                            {
                                similarBlockColumns.AddRange(bbox);
                            }
                        }
                    }
                    tr.Commit();
                }
            }

            if (similarBlockColumns.Count > 0)
            {
                return similarBlockColumns;
            }

            // Null rather than an empty list means no reference matched; the caller replaces it
            // with an empty list.
            return null;
        }

       
        /// <summary>
        /// Explode gives in-memory copies of the reference's contents placed in the parent's
        /// coordinates, so nested rectangles line up with the drawing. Recursion goes as deep as
        /// the block nesting, and non-block entities are skipped. Nested references are matched on
        /// Name.
        /// </summary>
        private static List<Polyline> NestedBoundingBox(BlockReference blkRefToProcess, string blkName, Transaction tr)
        {
            List<Polyline> polylines = new List<Polyline>();
            using (DBObjectCollection nestedEnts = new DBObjectCollection())
            {
                blkRefToProcess.Explode(nestedEnts);
                foreach (object nested in nestedEnts)
                {
                    if (nested is BlockReference blkRef)
                    {
                        if (blkRef.Name == blkName)
                        {                                 
                            polylines.Add(StandardColumnCreator(blkRef));
                        }
                        else
                        {
                            polylines.AddRange(NestedBoundingBox(blkRef, blkName, tr));
                        }
                    }
                }
                return polylines;
            }
        }
    }
}
