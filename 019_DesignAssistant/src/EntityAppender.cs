/*
 * Writes a placed sprinkler and its related geometry into the active drawing's current space
 * within one transaction. It adds the coverage hatch, which can be merged with the existing layout
 * hatches, along with the optional dimension lines, the zone hatches and the block reference with
 * its XData and attributes. It then raises the walls and soffits in draw order. Static flags on
 * InputData decide which parts are written. MoveSprinklersToTop runs on its own and selects layout
 * entities and outlines by type and layer before lifting them. MergePreviousAndCurrentHatch and
 * HatchToRegion turn existing hatches into regions, unite them with the new coverage and replace
 * them with a single hatch.
 */
using NSVLibUtils;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Design_Assistant.Sprinkler;
using Gile.AutoCAD.R20.Geometry;
using GardaVik.Objects;
using System;
using System.Collections.Generic;
using System.Linq;
using PelnoFen.Enums;
using GardaVik;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace Design_Assistant
{
    public class EntityAppender
    {
        /// <summary>
        /// Everything happens inside one transaction, so an exception before Commit leaves the
        /// drawing unchanged. Any failure is rethrown as a plain Exception that carries only the
        /// original message text.
        /// </summary>
        public static void Append(AbstractSprinkler sprinkler, JigOptionCreator jigOptions, WallsAndSoffits wallsAndSoffit)
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            try
            {
                using (Transaction tr = doc.Database.TransactionManager.StartTransaction())
                {
                    // The current space is opened for write because every entity below is appended
                    // to it.
                    BlockTableRecord curSpace = tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;

                    // Add rotated area to drawing if it exists
                    if (sprinkler.CoveredArea.Area > 0)
                    {
                        // This hatch is only used when merging is off. With MergeHatches on it is
                        // replaced by the merged result, which is built with the same ToHatch
                        // arguments.
                        Hatch rotatedCoveredHatch = sprinkler.CoveredArea.ToHatch(150, 55);

                        if (InputData.KeepDimensions)
                        {
                            if (jigOptions.DimLineA != null)
                            {
                                curSpace.AppendEntity(jigOptions.DimLineA);
                                tr.AddNewlyCreatedDBObject(jigOptions.DimLineA, true);
                            }
                            if (jigOptions.DimLineB != null)
                            {
                                curSpace.AppendEntity(jigOptions.DimLineB);
                                tr.AddNewlyCreatedDBObject(jigOptions.DimLineB, true);
                            }
                        }
                        if (InputData.MergeHatches)
                        {
                            rotatedCoveredHatch = MergePreviousAndCurrentHatch(tr, sprinkler);
                        }
                        if (rotatedCoveredHatch != null)
                        {
                            curSpace.AppendEntity(rotatedCoveredHatch);
                            tr.AddNewlyCreatedDBObject(rotatedCoveredHatch, true);
                        }
                    }

                    // Add NSVObjects hatches if allowed
                    if (InputData.KeepNSVObjectsHatch)
                    {
                        // Null entries are skipped. Each zone hatch is cloned so the zone keeps
                        // its own instance, and the copy is what gets appended.
                        foreach (INSVObject obj in sprinkler.NSVObjects)
                        {
                            if (obj != null)
                            {
                                if (obj.Zone.IntermediateRegion != null)
                                {
                                    Hatch interHatchCloned = obj.Zone.IntermediateHatch.Clone() as Hatch;
                                    curSpace.AppendEntity(interHatchCloned);
                                    tr.AddNewlyCreatedDBObject(interHatchCloned, true);
                                }
                                if (obj.Zone.RestrictedRegion != null)
                                {
                                    Hatch restrHatchCloned = obj.Zone.RestrictedHatch.Clone() as Hatch;
                                    curSpace.AppendEntity(restrHatchCloned);
                                    tr.AddNewlyCreatedDBObject(restrHatchCloned, true);
                                }
                            }
                        }
                    }


                    // Add rotated sprinkler to drawing
                    Dictionary<string, string> xData = new Dictionary<string, string>
                    {
                        { "rotation", sprinkler.PCA.Rotation.ToString() },
                        { "type", sprinkler.SprinklerType.ToString() },
                        { "orientation", InputData.SprinklerOrientation.ToString() },
                        { "deflector", sprinkler.DeflectorToCeiling.ToString() },
                        { "coverage", sprinkler.Coverage },
                        { "spacing", sprinkler.Spacing },
                        { "undersoffit", sprinkler.IsUnderSoffit.ToString() }
                    };
                    // The values are stored as strings under the "Layout App" application name.
                    // This happens before the block reference is appended to the space.
                    XDataUtil.SetXdata(tr, sprinkler.BlockRef, "Layout App", xData);

                    // The block reference must be in the database before the attribute step below,
                    // which works from its ObjectId.
                    curSpace.AppendEntity(sprinkler.BlockRef);
                    tr.AddNewlyCreatedDBObject(sprinkler.BlockRef, true);

                    // Only the sidewall list is null-checked, although the pendent list is the one
                    // used in the other branch. The exact type comparison sends subclasses of
                    // SidewallSprinkler down the pendent branch.
                    if (InputData.sidewallAttributes != null)
                    {
                        if (sprinkler.GetType() == typeof(SidewallSprinkler))
                        {
                            AttributeUtils.AssignAttributeToBlock(sprinkler.BlockRef.ObjectId, InputData.sidewallAttributes, true, true);
                        }
                        else
                        {
                            AttributeUtils.AssignAttributeToBlock(sprinkler.BlockRef.ObjectId, InputData.pendentAttributes, true, true);
                        }

                    }

                    // This runs after every append, so walls and soffits end up drawn above the
                    // hatches just added.
                    WallsAndSoffitDrawOrderToTop(tr, curSpace, wallsAndSoffit);

                    tr.Commit();
                }

            }
            catch (Exception ex)
            {
                throw new Exception("Could not append entitites to database: \n" + ex.Message);
            }

        }

        /// <summary>
        /// Moves the sprinklers and their block outlines to the top of the draw order
        /// </summary>
        public static void MoveSprinklersToTop(Polyline roomPolyline)
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            Editor ed = doc.Editor;
            ObjectIdCollection sprinklersIDs = new ObjectIdCollection();

            // A comma-separated value in a filter matches any of the listed entity types.
            TypedValue[] filterList = new TypedValue[]
            {
                  new TypedValue((int)DxfCode.Start, "INSERT,CIRCLE,TEXT"),
                  new TypedValue((int)DxfCode.LayerName, "BRAVOTRALayout")
            };

            PromptSelectionResult selectionResult = ed.SelectAll(new SelectionFilter(filterList));

            // If nothing matches, the status is not OK and the collection stays empty.
            if (selectionResult.Status == PromptStatus.OK)
            {
                sprinklersIDs = new ObjectIdCollection(selectionResult.Value.GetObjectIds());
            }

            // Also move the block outline of sprinklers to front
            filterList = new TypedValue[]
            {
                  new TypedValue((int)DxfCode.Start, "LWPOLYLINE"),
                  new TypedValue((int)DxfCode.LayerName, $"{NSVLayers.Design},{NSVLayers.Construction}")
            };

            selectionResult = ed.SelectAll(new SelectionFilter(filterList));

            if (selectionResult.Status == PromptStatus.OK)
            {
                foreach (ObjectId objId in selectionResult.Value.GetObjectIds())
                {
                    sprinklersIDs.Add(objId);
                }
            }

            // Returns early so that no transaction is opened when there is nothing to reorder.
            if (sprinklersIDs.Count == 0) return;

            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                BlockTableRecord curSpace = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;

                try
                {
                    DrawOrderTable dot = tr.GetObject(curSpace.DrawOrderTableId, OpenMode.ForWrite) as DrawOrderTable;
                    dot.MoveToTop(sprinklersIDs);
                }
                catch (Exception)
                {
                    Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Error while changing sprinklers draw order");
                }
                finally
                {
                    // The commit sits in finally, so it runs even when the draw-order change
                    // fails; that failure is only reported on the command line.
                    tr.Commit();
                }
            }
        }

        /// <summary>
        /// Errors here are caught and printed rather than thrown, so Append still commits the
        /// sprinkler if reordering fails.
        /// </summary>
        private static void WallsAndSoffitDrawOrderToTop(Transaction tr, BlockTableRecord curSpace, WallsAndSoffits wallsAndSoffit)
        {
            try
            {
                DrawOrderTable dot = tr.GetObject(curSpace.DrawOrderTableId, OpenMode.ForWrite) as DrawOrderTable;
                ObjectIdCollection wallsAndSoffitIDs = new ObjectIdCollection();
                foreach (SoffitStructure soffit in wallsAndSoffit.SoffitStructures)
                {
                    // Soffit polylines with an invalid ObjectId are left out. The room walls
                    // polyline below is added without this check.
                    if (soffit.SoffitPolyline.ObjectId.IsValid)
                    {
                        wallsAndSoffitIDs.Add(soffit.SoffitPolyline.ObjectId);
                    }
                }

                wallsAndSoffitIDs.Add(wallsAndSoffit.RoomWalls.Polyline.ObjectId);

                dot.MoveToTop(wallsAndSoffitIDs);
            }
            catch (Exception)
            {
                Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Error while changing walls and soffit draw order");
            }
        }

        /// <summary>
        /// Selects every hatch on the layout layer and unites their regions with the sprinkler's
        /// covered area. It erases the hatches that were read successfully and returns one new
        /// hatch. If the selection finds nothing, it returns a hatch of the covered area alone.
        /// </summary>
        private static Hatch MergePreviousAndCurrentHatch(Transaction tr, AbstractSprinkler sprinkler)
        {
            SelectionFilter selectionFilter = new SelectionFilter(
                new TypedValue[]
                {
                    new TypedValue((int)DxfCode.Start, "HATCH"),
                    new TypedValue((int)DxfCode.LayerName, "BRAVOTRALayout")
                }
            );

            PromptSelectionResult selectionResult = Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(selectionFilter);
            if (selectionResult.Status == PromptStatus.OK)
            {
                // An empty region acts as the accumulator for the union.
                Region unionRegion = new Region();
                List<Hatch> hatchesToNotDelete = new List<Hatch>();
                foreach (ObjectId item in selectionResult.Value.GetObjectIds())
                {
                    Hatch hatch = tr.GetObject(item, OpenMode.ForRead) as Hatch;
                    if (hatch != null)
                    {
                        try
                        {
                            // A failing conversion is caught here, and the hatch is recorded so
                            // the erase pass keeps it. For example, an empty region list from
                            // HatchToRegion throws, and that hatch stays in the drawing.
                            Region region = HatchToRegion(hatch);
                            if (region.Area > 0)
                            {
                                // BooleanOperation modifies both regions, so a clone is passed to
                                // leave the converted region untouched.
                                unionRegion.BooleanOperation(BooleanOperationType.BoolUnite, region.Clone() as Region);
                            }
                        }
                        catch (Exception)
                        {
                            Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Error in merging previous hatch");
                            hatchesToNotDelete.Add(hatch);
                        }

                    }
                }

                // This is the sprinkler's own CoveredArea object rather than a copy, so after the
                // union the sprinkler's covered area also includes the earlier hatches.
                Region rotatedRegion = sprinkler.CoveredArea;
                rotatedRegion.BooleanOperation(BooleanOperationType.BoolUnite, unionRegion);

                // Example: with three selected hatches, where one fails to convert and one yields
                // a zero-area region, the failed one is kept. The other two are erased, even
                // though the zero-area one added nothing to the union.
                foreach (ObjectId item in selectionResult.Value.GetObjectIds())
                {
                    Hatch hatch = tr.GetObject(item, OpenMode.ForWrite) as Hatch;
                    if (hatch != null && !hatchesToNotDelete.Contains(hatch))
                    {
                        hatch.Erase();
                    }
                }


                // Returns a new hatch that is not yet in the database. Append is what appends it
                // to the current space.
                return rotatedRegion.ToHatch(150, 55);
            }

            return sprinkler.CoveredArea.ToHatch(150, 55);

        }

        /// <summary>
        /// Builds one region from a hatch's boundary loops. CreateFromCurves gives a region per
        /// closed loop, and the first region absorbs the others by union. With a single loop, the
        /// loop below does not run.
        /// </summary>
        private static Region HatchToRegion(Hatch hatch)
        {
            List<Curve> hatchBoundary = hatch.GetBoundary();
            DBObjectCollection curves = new DBObjectCollection();
            hatchBoundary.ForEach(c => curves.Add(c));
            DBObjectCollection regions = Region.CreateFromCurves(curves);
            hatchBoundary.ForEach(c => c.Dispose());              // Dispose the boundary curves
            // If no region could be built, this index throws, and the caller handles the
            // exception.
            Region rgn = (Region)regions[0];
            if (1 < regions.Count)
            {
                for (int i = 1; i < regions.Count; i++)
                {
                    rgn.BooleanOperation(BooleanOperationType.BoolUnite, (Region)regions[i]);
                    // Each extra region is disposed once it has been united into the first one.
                    regions[i].Dispose();
                }
            }

            return rgn;
        }
    }
}
