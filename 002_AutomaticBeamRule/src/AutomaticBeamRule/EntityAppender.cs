/*
 * Writes a placed sprinkler and its companion entities into the current space, inside the caller's
 * top transaction. Append can keep the jig's two dimension lines, and can merge the new coverage
 * with every existing BRAVOTRALayout hatch into one hatch. It then appends the coverage hatch and
 * the sprinkler block reference, assigns attributes and tags the block with BeamRuleApp xdata.
 * Last, it moves all NSVPENDENTTEMPSPRINKLER blocks and the kept dimension lines to the top of the
 * draw order. Nothing is committed here; the caller's transaction decides whether the changes
 * stay.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using AutomaticBeamRule.Models;
using Gile.AutoCAD.R20.Geometry;
using JigWithDimension;
using NSVLibUtils;
using NSVLibUtils.Bahrani;
using System;
using System.Collections.Generic;

namespace AutomaticBeamRule
{
    public class EntityAppender
    {
        /// <summary>
        /// The database whose current space receives the entities. Its document's editor runs the
        /// hatch and block selections.
        /// </summary>
        Database _db;
        public EntityAppender(Database db)
        {
            _db = db;
        }
        
        /// <summary>
        /// Stores the placement settings on the block reference as key/value strings under
        /// BeamRuleApp. Under a beam the deflector entry takes UnderBeamDeflector, otherwise
        /// DeflectorToCeiling, and IsUnderBeam is stored as "True" or "False".
        /// </summary>
        private void SetBlockRefXData(Transaction tr, Sprinkler sprinkler)
        {
            var xDateDic = new Dictionary<string, string>()
            {
                { "type", InputData.SprinklerType.ToString() },
                { "spacing", InputData.PendentSpacing },
                { "coverage", InputData.PendentCoverage },
                { "deftoceiling", sprinkler.IsUnderBeam.Item1 ? InputData.UnderBeamDeflector.ToString() : InputData.DeflectorToCeiling.ToString()},
                { "IsUnderBeam", sprinkler.IsUnderBeam.Item1.ToString() }
            };
            XDataUtil.SetXdata(tr, sprinkler.BlockReference, "BeamRuleApp", xDateDic);
        }
        /// <summary>
        /// Needs an active transaction: the top transaction is used and is neither committed nor
        /// disposed here. Any failure shows a message box and is rethrown to the caller.
        /// </summary>
        public void Append(Sprinkler sprinkler, JigOptionCreator jigOptions)
        {
            
            try
            {
                var tr = _db.TransactionManager.TopTransaction;
                var ed = Application.DocumentManager.GetDocument(_db).Editor;
                // Opened for write because the hatch, the dimensions and the block reference are
                // all appended to it.
                BlockTableRecord currentSpace = tr.GetObject(_db.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;
                var hatch = sprinkler.CoveredHatch;
                // Dimension lines become database objects only when KeepDimensions is set.
                // Otherwise they are never added and get no ObjectId.
                if (InputData.KeepDimensions == true)
                {
                    
                    if (jigOptions.DimLineA != null)
                    {
                        currentSpace.AppendEntity(jigOptions.DimLineA);
                        tr.AddNewlyCreatedDBObject(jigOptions.DimLineA, true);
                    }
                    if (jigOptions.DimLineB != null)
                    {
                        currentSpace.AppendEntity(jigOptions.DimLineB);
                        tr.AddNewlyCreatedDBObject(jigOptions.DimLineB, true); ;
                    }
                }

                // Unites every existing hatch on BRAVOTRALayout with the new coverage, erases the old
                // hatches and replaces them with a single merged hatch.
                if (InputData.MergeHatches)
                {
                    TypedValue[] hatchFilterType = new TypedValue[2];
                    hatchFilterType.SetValue(new TypedValue((int)DxfCode.Start, "HATCH"), 0);
                    hatchFilterType.SetValue(new TypedValue((int)DxfCode.LayerName, "BRAVOTRALayout"), 1);
                    // To apply the filter when selecting the geometry we assign a SelectionFilter object to an SelectionSet object. 
                    SelectionFilter filterX = new SelectionFilter(hatchFilterType);
                    // When the PromptSelectionResult object is generated we will loop through the qualifying geometry.
                    // Store he result in a PromptSelectionResult object
                    PromptSelectionResult hatchSelRes = ed.SelectAll(filterX);
                    // Status is OK only when at least one hatch matches. In that case boundaryReg
                    // starts empty and grows by uniting a clone of each region built from each
                    // hatch's boundary curves.
                    if (hatchSelRes.Status == PromptStatus.OK)
                    {
                        Region boundaryReg = new Region();

                        foreach (ObjectId item in hatchSelRes.Value.GetObjectIds())
                        {
                            Hatch h = tr.GetObject(item, OpenMode.ForRead) as Hatch;
                            if (h != null)
                            {
                                var edges = h.GetBoundary();
                                DBObjectCollection objAsCollection = new DBObjectCollection();
                                foreach (var edge in edges)
                                {
                                    objAsCollection.Add(edge);
                                }
                                var regions = Autodesk.AutoCAD.DatabaseServices.Region.CreateFromCurves(objAsCollection);
                                foreach (Autodesk.AutoCAD.DatabaseServices.Region item2 in regions)
                                {
                                    boundaryReg.BooleanOperation(BooleanOperationType.BoolUnite, item2.Clone() as  Autodesk.AutoCAD.DatabaseServices.Region);
                                }
                                // The boundary curves were needed only to build regions, so they
                                // are disposed once those regions are united.
                                foreach (var edge in edges)
                                {
                                    edge.Dispose();
                                }
                            }
                        }
                        // The new coverage is united with the merged old coverage, so the single
                        // hatch made below covers both.
                        var reg = sprinkler.CoveredRegion;
                        reg.BooleanOperation(BooleanOperationType.BoolUnite, boundaryReg);

                        // Old hatches are erased only after their outlines have been captured in
                        // the union.
                        foreach (ObjectId item in hatchSelRes.Value.GetObjectIds())
                        {
                            Hatch h = tr.GetObject(item, OpenMode.ForWrite) as Hatch;
                            if (h != null)
                                h.Erase();
                        }
                        // When no BRAVOTRALayout hatch exists, the original coverage hatch is kept.
                        hatch = reg.ToHatch(150, 150) as Hatch;
                    }
                }
                // Appended after any merge, so this is either the sprinkler's own coverage hatch
                // or the merged replacement.
                if (hatch != null)
                {
                    currentSpace.AppendEntity(hatch);
                    tr.AddNewlyCreatedDBObject(hatch, true);
                }
                    
                ObjectId blockId = currentSpace.AppendEntity(sprinkler.BlockReference);
                tr.AddNewlyCreatedDBObject(sprinkler.BlockReference, true);
                // Attributes are assigned only after the block reference has an ObjectId in the
                // database.
                if (InputData.SprinklerAttributes != null)
                {
                    blockId.AssignAttributeToBlock(InputData.SprinklerAttributes, true, true);
                }
                
                SetBlockRefXData(tr, sprinkler);
                
                // Define the criteria for filtering the geometry. 
                TypedValue[] filterType = new TypedValue[1];
                filterType.SetValue(new TypedValue((int)DxfCode.BlockName, "NSVPENDENTTEMPSPRINKLER"), 0);
                // To apply the filter when selecting the geometry we assign a SelectionFilter object to an SelectionSet object. 
                SelectionFilter filter = new SelectionFilter(filterType);
                // When the PromptSelectionResult object is generated we will loop through the qualifying geometry.
                // Store he result in a PromptSelectionResult object
                PromptSelectionResult selRes = ed.SelectAll(filter);
                try
                {
                    // With no such blocks in the drawing the method returns here, so kept
                    // dimension lines are not moved to the top either.
                    if (selRes.Status != PromptStatus.OK)
                        return;

                    DrawOrderTable doTable = (DrawOrderTable)tr.GetObject(currentSpace.DrawOrderTableId,
                                                                   OpenMode.ForWrite);
                    var objIds2Move = new ObjectIdCollection(selRes.Value.GetObjectIds());
                    // A dimension line has a non-null ObjectId only when it was appended above, so
                    // lines that were never added are skipped.
                    if (jigOptions.DimLineA != null && jigOptions.DimLineA.ObjectId != ObjectId.Null)
                        objIds2Move.Add(jigOptions.DimLineA.ObjectId);
                    if (jigOptions.DimLineB != null && jigOptions.DimLineB.ObjectId != ObjectId.Null)
                        objIds2Move.Add(jigOptions.DimLineB.ObjectId);
                    doTable.MoveToTop(objIds2Move);
                }
                catch (Exception ex)
                {
                    // An error here shows this box and then, after the rethrow, the outer box as
                    // well.
                    System.Windows.Forms.MessageBox.Show("Exception in draw order table " + ex.Message);
                    throw ex;
                }
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show("Exception in entity appender " + ex.Message + ex.InnerException?.Message);
                throw ex;
            }
        }
    }
}
