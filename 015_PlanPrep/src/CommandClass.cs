/*
 * Registers AutoCAD commands that prepare a plan drawing. They isolate a selection, erase or
 * restore nested blocks, force colors, layers, line weight, thickness and hatch transparency,
 * flatten Z, label ceiling hatches with elevation codes and trim grid lines. Each command first
 * calls Initialize.INITIALIZE for PlanPrep and returns quietly if it throws. Most commands wrap
 * their work between LayerUtils.UnlockLayers and a LockLayers call in finally, so locked layers
 * are editable only while the command runs. The color and layer commands also freeze and turn off
 * the NSVLayers set for the duration, and the edits themselves are done by helper classes and
 * dialogs that receive the document or the collected ids.
 */
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Colors;
using NSVLibUtils;
using PelnoFen.Enums;
using NorbeDor;
using GeneralEngineering;
using PlanPrep.Properties;
using System.Linq;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Autodesk.AutoCAD.Windows;
using Document = Autodesk.AutoCAD.ApplicationServices.Document;
using Polyline = Autodesk.AutoCAD.DatabaseServices.Polyline;
using Exception = System.Exception;
using AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using ColorDialog = Autodesk.AutoCAD.Windows.ColorDialog;
using Color = Autodesk.AutoCAD.Colors.Color;
using System.Collections.Specialized;

[assembly: CommandClass(typeof(PlanPrep.CommandClass))]

namespace PlanPrep
{
    /// <summary>
    /// The assembly attribute above lets AutoCAD create the instance that the non-static
    /// CommandMethod handlers run on, so the fields below keep their values between NCH runs on
    /// that instance.
    /// </summary>
    public class CommandClass
    {
        /// <summary>
        /// Stays true until an NCH run gets through inserting its codes. It is passed to
        /// SetTextProperties each run, so a cancelled or failed run leaves it true.
        /// </summary>
        private bool _firstTime = true;
        /// <summary>
        /// Block definition count handed to BlockDef on each NCH run and replaced by the count
        /// BlockDef reports back.
        /// </summary>
        private int _blkDefCount;
        /// <summary>
        /// Text settings reused by later NCH runs. It is replaced only when SetTextProperties
        /// reports ChangeText; otherwise the previous value, null until first set, goes to BlockDef
        /// and InsertCodeCeiling.
        /// </summary>
        private TextProperties _textProperties;

        /// <summary>
        /// Isolates a selection: everything currently visible is hidden, only the chosen ids are
        /// shown again, and KeepObjects gets both sets. A cancelled collector or a null id
        /// collection returns before any visibility changes, and the finally block relocks layers
        /// on every path.
        /// </summary>
        [CommandMethod("NCB")]
        public void CleanBlocks()
        {
            Document doc = AcadApp.DocumentManager.MdiActiveDocument;
            Autodesk.AutoCAD.DatabaseServices.Database db = doc.Database;
            Editor ed = doc.Editor;

            LayerUtils layerclass = new LayerUtils();

            try
            {
                try
                {
                    Initialize.INITIALIZE(PelnoFen.Enums.AppsNames.PlanPrep);
                }
                catch (Exception)
                {
                    return;
                }

                layerclass.UnlockLayers();

                ObjectIDCollector collector = new ObjectIDCollector(doc);

                if (collector.Cancel)
                {
                    return;
                }

                ObjectIdCollection opids = collector.ObjectIds;

                if (opids == null)
                {
                    return;
                }

                ObjectIdCollection visibleobjectIDs = new FindVisibleObjects(doc).VisibleObjectIds;

                // Order matters: hiding the whole visible set first and then showing the selection
                // leaves the selected objects visible even though they belong to the hidden set.
                ObjectVisibility.Hide(doc, visibleobjectIDs);

                ObjectVisibility.Show(doc, opids);

                new KeepObjects(visibleobjectIDs, opids, doc);

                return;
            }
            catch (Exception e)
            {
                ed.WriteMessage("Operation Failed");
                return;
            }
            finally
            {
                layerclass.LockLayers();
            }
        }

        /// <summary>
        /// Opens the CleanNestedBlocks dialog, which does the work, with layers unlocked while it
        /// is open; any exception message goes to the command line before layers are relocked.
        /// </summary>
        [CommandMethod("NCNB")]
        public void DeleteNestedBlocks()
        {
            try
            {
                Initialize.INITIALIZE(PelnoFen.Enums.AppsNames.PlanPrep);
            }
            catch (Exception)
            {
                return;
            }
            
            // LayerUtils is created only after initialization succeeds, so a failed initialization
            // returns without touching layer locks.
            LayerUtils layerclass = new LayerUtils();
            
            try
            {
                layerclass.UnlockLayers();
                
                CleanNestedBlocks form = new CleanNestedBlocks();
                
                form.ShowDialog();

                return;
            }
            catch (Exception ex)
            {
                AcadApp.DocumentManager.MdiActiveDocument.Editor.WriteMessage(ex.Message);
                return;
            }
            finally
            {
                layerclass.LockLayers();
            }
        }

        /// <summary>
        /// Static handler that erases each picked nested entity from the block definition holding
        /// it, so the change shows in every reference of that block.
        /// </summary>
        [CommandMethod("NENB")]
        public static void EditNestedBlocks()
        {
            try
            {
                Initialize.INITIALIZE(PelnoFen.Enums.AppsNames.PlanPrep);
            }
            catch (Exception)
            {
                return;
            }

            Document doc = AcadApp.DocumentManager.MdiActiveDocument;
            Autodesk.AutoCAD.DatabaseServices.Database HostDb = doc.Database;
            Editor ed = doc.Editor;

            bool flag = false;
            using (Autodesk.AutoCAD.DatabaseServices.Transaction t = doc.TransactionManager.StartTransaction())
            {
                // SelectNestedEntities returns false when its prompt loop ends with Esc, so picks
                // gathered before Esc are dropped and nothing is erased; ending the loop with
                // Enter keeps them.
                if (Functions.SelectNestedEntities(ed, out ObjectIdCollection ids, out List<Autodesk.AutoCAD.DatabaseServices.FullSubentityPath> paths))
                {
                    if (ids.Count > 0)
                    {
                        for (int i = 0; i < ids.Count; i++)
                        {
                            Autodesk.AutoCAD.DatabaseServices.Entity subent = t.GetObject(ids[i], Autodesk.AutoCAD.DatabaseServices.OpenMode.ForWrite) as Autodesk.AutoCAD.DatabaseServices.Entity;

                            // An id that does not open as an Entity is skipped. flag records
                            // whether anything was erased, so Regen runs only in that case.
                            if (subent != null)
                            {
                                flag = true;
                                subent.Erase();
                            }
                        }
                    }
                }
                t.Commit();
            }
            if (flag) ed.Regen();
        }

        /// <summary>
        /// Shows the blocks that FindHiddenBlocks reports as hidden by frozen layers in
        /// HiddenBlocksForm, with layers unlocked while the dialog stays open; errors are written
        /// to the command line on a new line.
        /// </summary>
        [CommandMethod("NRNB")]
        public void RetrieveNestedHiddenBlocks()
        {
            Document doc = AcadApp.DocumentManager.MdiActiveDocument;
            Autodesk.AutoCAD.DatabaseServices.Database db = doc.Database;
            Editor ed = doc.Editor;

            try
            {
                Initialize.INITIALIZE(PelnoFen.Enums.AppsNames.PlanPrep);
            }
            catch (Exception)
            {
                return;
            }

            LayerUtils layerclass = new LayerUtils();

            try
            {
                layerclass.UnlockLayers();
                HiddenBlocksForm form = new HiddenBlocksForm(FindHiddenBlocks.ByFrozenLayer(doc));
                form.ShowDialog();
                return;
            }
            catch (Exception ex)
            {
                ed.WriteMessage(("\n" + ex.Message));
                return;
            }
            finally
            {
                layerclass.LockLayers();
            }
        }

        /// <summary>
        /// Forces a chosen color onto drawing entities through ChangeEntityColorOrLayer, optionally
        /// with a second color for hatches.
        /// </summary>
        [CommandMethod("NFBC")]
        public void ForceBackgroundColor()
        {
            try
            {
                Initialize.INITIALIZE(PelnoFen.Enums.AppsNames.PlanPrep);
            }
            catch (Exception)
            {
                return;
            }

            Document doc = AcadApp.DocumentManager.MdiActiveDocument;
            Autodesk.AutoCAD.DatabaseServices.Database db = doc.Database;
            Editor ed = doc.Editor;

            LayerUtils layerclass = new LayerUtils();

            try
            {
                layerclass.UnlockLayers();

                // The NSVLayers layers stay frozen and off for the whole command; the finally
                // block turns them back on after relocking, on every path including cancel.
                layerclass.FreezeAndOffNSVLayers<PelnoFen.Enums.NSVLayers>();
                HashSet<string> offLayers = layerclass.FrozenLayers;
                HashSet<string> frozenLayers = layerclass.OffLayers;

                ColorDialog colorDialog = new ColorDialog();
                colorDialog.ShowDialog();
                // Closing the first color dialog without a color ends the command, and the finally
                // block still restores the layers.
                if (colorDialog.Color == null)
                {
                    return;
                }
                (Color first, Color second) color;

                color.first = colorDialog.Color;

                PromptKeywordOptions options = new PromptKeywordOptions("\nUse difference color for hatch objects?");
                options.Keywords.Add("Yes");
                options.Keywords.Add("No");
                options.Keywords.Default = ("Yes");

                // Enter accepts the default Yes. Any other result, including Esc, gives hatches
                // the same color as other entities. If the second dialog returns no color, the
                // first color is reused instead of ending the command.
                if (ed.GetKeywords(options).StringResult == "Yes")
                {
                    colorDialog = new ColorDialog();
                    colorDialog.ShowDialog();

                    if (colorDialog.Color != null)
                    {
                        color.second = colorDialog.Color;
                    }
                    else
                    {
                        color.second = color.first;
                    }
                }
                else
                {
                    color.second = color.first;
                }

                // The constructor performs the recoloring, and the instance is not used afterward.
                ChangeEntityColorOrLayer changeEntityColorOrLayer = new ChangeEntityColorOrLayer(offLayers, frozenLayers, color);

                return;
            }
            catch (Exception ex)
            {
                ed.WriteMessage(("\nError occured: " + ex.Message));
                return;
            }
            finally
            {
                layerclass.LockLayers();
                layerclass.UnFreezeAndTurnOnNSVLayers<PelnoFen.Enums.NSVLayers>();
                ed.Regen();
            }
        }

        /// <summary>
        /// Same flow as NFBC, but entities are moved to chosen layers instead of being given a
        /// chosen color.
        /// </summary>
        [CommandMethod("NFBL")]
        public void ForceBackgroundLayer()
        {
            try
            {
                Initialize.INITIALIZE(PelnoFen.Enums.AppsNames.PlanPrep);
            }
            catch (Exception)
            {
                return;
            }

            Document doc = AcadApp.DocumentManager.MdiActiveDocument;
            Autodesk.AutoCAD.DatabaseServices.Database db = doc.Database;
            Editor ed = doc.Editor;

            LayerUtils layerclass = new LayerUtils();
            try
            {
                layerclass.UnlockLayers();

                layerclass.FreezeAndOffNSVLayers<PelnoFen.Enums.NSVLayers>();

                HashSet<string> offLayers = layerclass.FrozenLayers;
                HashSet<string> frozenLayers = layerclass.OffLayers;
                // Candidate layers for both dialogs, read after the NSV layers have been frozen
                // and turned off.
                HashSet<string> list = layerclass.TotalActiveLayers;

                (string first, string second) layers;

                LayerList firstLayerList = new LayerList("Select Layer", list);
                firstLayerList.ShowDialog();
                string lyr = firstLayerList.selectedLayer;
                if (lyr == null)
                {
                    return;
                }
                layers.first = lyr;

                PromptKeywordOptions options = new PromptKeywordOptions("\nUse difference color for hatch objects?");
                options.Keywords.Add("Yes");
                options.Keywords.Add("No");
                options.Keywords.Default = ("Yes");

                // Unlike NFBC, closing the second layer dialog without a choice ends the whole
                // command instead of falling back to the first layer.
                if (ed.GetKeywords(options).StringResult == "Yes")
                {
                    LayerList secondLayerList = new LayerList("Select Layer", list);
                    secondLayerList.ShowDialog();
                    lyr = secondLayerList.selectedLayer;
                    if (lyr == null)
                    {
                        return;
                    }
                    layers.second = lyr;
                }
                else
                {
                    layers.second = layers.first;
                }

                // Index 256 with ColorMethod.ByLayer is the ByLayer color. It is passed as both
                // colors, so entities follow the color of the layer they are assigned to.
                Color black = Autodesk.AutoCAD.Colors.Color.FromColorIndex(ColorMethod.ByLayer, 256);

                ChangeEntityColorOrLayer changeEntityColorOrLayer = new ChangeEntityColorOrLayer(offLayers, frozenLayers, (black, black), layers);

                return;
            }
            catch (Exception ex)
            {
                ed.WriteMessage("\nError occured while setting background layer!" + ex.Message);
                return;
            }
            finally
            {
                layerclass.LockLayers();
                layerclass.UnFreezeAndTurnOnNSVLayers<PelnoFen.Enums.NSVLayers>();
                ed.Regen();
            }
        }

        /// <summary>
        /// Zeroes line weight, thickness and global width for whichever options ForceLineWeightForm
        /// returns. With none chosen it returns before opening any transaction.
        /// </summary>
        [CommandMethod("NFL")]
        public void ForceLineWeightCMD()
        {
            try
            {
                Initialize.INITIALIZE(PelnoFen.Enums.AppsNames.PlanPrep);
            }
            catch (Exception)
            {
                return;
            }

            ForceLineWeightForm form = new ForceLineWeightForm();

            form.ShowDialog();

            if (!form.lineWeight && !form.thickness && !form.globalWidth)
            {
                return;
            }

            Document doc = AcadApp.DocumentManager.MdiActiveDocument;
            Autodesk.AutoCAD.DatabaseServices.Database HostDb = doc.Database;
            Editor ed = doc.Editor;

            using (Autodesk.AutoCAD.DatabaseServices.Transaction trans = HostDb.TransactionManager.StartTransaction())
            {
                BlockTable blkTbl = trans.GetObject(HostDb.BlockTableId, OpenMode.ForRead) as BlockTable;
                BlockTableRecord mSBlkTblRec = trans.GetObject(blkTbl[BlockTableRecord.ModelSpace], OpenMode.ForWrite) as BlockTableRecord;

                // Worked limit: 200 model space objects with two options ticked gives 200 * 2 =
                // 400, one model space pass per chosen property, all sharing one meter.
                int numOfObj = mSBlkTblRec.Cast<ObjectId>().Count();
                int numOfProp = 0;

                if (form.lineWeight) numOfProp++;
                if (form.thickness) numOfProp++;
                if (form.globalWidth) numOfProp++;

                using (ProgressMeter progress = new ProgressMeter())
                {
                    progress.SetLimit(numOfObj * numOfProp);
                    progress.Start("Working On File...");

                    if (form.lineWeight)
                    {
                        ForceLineWeight.setZero(progress);
                    }
                    if (form.thickness)
                    {
                        ForceThickness.setZero(progress);
                    }
                    if (form.globalWidth)
                    {
                        ForceGlobalWidth.setZero(progress);
                    }

                    progress.Stop();
                    // Lists the chosen properties joined by " &" and picks has or have from how
                    // many are chosen. For example, line weight plus global width gives "The Line
                    // Weight & Global Width of all objects have been set to 0".
                    MessageBox.Show("The" + (form.lineWeight ? " Line Weight" : "") + ((form.lineWeight && form.thickness) ? " &" : "") + (form.thickness ? " Thikness" : "") + (((form.lineWeight || form.thickness) && form.globalWidth) ? " &" : "") + (form.globalWidth ? " Global Width" : "") + " of all objects " + ((Convert.ToInt32(form.lineWeight) + Convert.ToInt32(form.thickness) + Convert.ToInt32(form.globalWidth)) == 1 ? "has" : "have") + " been set to 0", "Done", MessageBoxButtons.OK, MessageBoxIcon.Information);
                }
                // Model space was opened for write in this transaction, and the commit comes only
                // after every chosen helper has finished and the meter has stopped.
                trans.Commit();
            }
            ed.Regen();
        }

        /// <summary>
        /// Opens RetrieveColorLayerForm with the active, frozen and off layer sets. A document lock
        /// is held for the whole time the modal dialog is open.
        /// </summary>
        [CommandMethod("NRB")]
        public void RetrieveBlockColor()
        {
            try
            {
                Initialize.INITIALIZE(PelnoFen.Enums.AppsNames.PlanPrep);
            }
            catch (Exception)
            {
                return;
            }

            Document doc = AcadApp.DocumentManager.MdiActiveDocument;
            Autodesk.AutoCAD.DatabaseServices.Database db = doc.Database;
            Editor ed = doc.Editor;

            LayerUtils layerclass = new LayerUtils();
            // Both sets are read before UnlockLayers and without any freezing by this command, so
            // they reflect the layer states already in the drawing.
            HashSet<string> offLayers = layerclass.FrozenLayers;
            HashSet<string> frozenLayers = layerclass.OffLayers;

            RetrieveColorLayerForm form = new RetrieveColorLayerForm(layerclass.TotalActiveLayers, offLayers, frozenLayers);

            // The form opens every reference for write, so locked layers are unlocked while it is open.
            layerclass.UnlockLayers();
            using (DocumentLock acLckDoc = doc.LockDocument())
            {
                form.ShowDialog();
            }
            layerclass.LockLayers();
        }

        /// <summary>
        /// Moves every selectable entity to Z = 0 through Flattener.TryFlatten, then runs
        /// ForceThickness.setZero on the same progress meter.
        /// </summary>
        [CommandMethod("NZR")]
        public void Zremove()
        {
            try
            {
                Initialize.INITIALIZE(PelnoFen.Enums.AppsNames.PlanPrep);
            }
            catch (Exception)
            {
                return;
            }

            Document doc = AcadApp.DocumentManager.MdiActiveDocument;
            Autodesk.AutoCAD.DatabaseServices.Database database = doc.Database;
            Editor ed = doc.Editor;

            LayerUtils layerclass = new LayerUtils();
            // Layers are unlocked outside the try, but the finally block below still relocks them
            // on each way out of the try.
            layerclass.UnlockLayers();

            try
            {
                using (Autodesk.AutoCAD.DatabaseServices.Transaction transaction = database.TransactionManager.StartTransaction())
                {
                    BlockTable blkTbl = transaction.GetObject(database.BlockTableId, OpenMode.ForRead) as BlockTable;
                    BlockTableRecord mSBlkTblRec = transaction.GetObject(blkTbl[BlockTableRecord.ModelSpace], OpenMode.ForWrite) as BlockTableRecord;

                    PromptSelectionResult result = ed.SelectAll();
                    // SelectAll reports Error when it finds nothing to select, which is answered
                    // with a message and no changes.
                    if (result.Status == PromptStatus.Error)
                    {
                        MessageBox.Show("There is No Entity to Z Remove", "Done", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }

                    ObjectId[] items = result.Value.GetObjectIds();
                    // Worked limit: 50 selected entities plus 50 model space objects gives 100.
                    // The meter also steps once before the loop and once for each entity that is
                    // flattened.
                    int count = mSBlkTblRec.Cast<ObjectId>().Count() + items.Length;

                    using (ProgressMeter pm = new ProgressMeter())
                    {
                        pm.SetLimit(count);
                        pm.Start("Working On File...");

                        pm.MeterProgress();

                        if (result != null)
                        {
                            if (result.Status == PromptStatus.OK)
                            {
                                foreach (ObjectId id in items)
                                {
                                    Autodesk.AutoCAD.DatabaseServices.Entity ent;
                                    ent = transaction.GetObject(id, OpenMode.ForWrite) as Autodesk.AutoCAD.DatabaseServices.Entity;

                                    if (ent != null)
                                    {
                                        // Only ids that open as an Entity are flattened and
                                        // counted on the meter.
                                        Flattener.TryFlatten(ent, doc);
                                        pm.MeterProgress();
                                    }
                                }
                            }
                        }
                        ForceThickness.setZero(pm);

                        pm.Stop();
                    }
                    // Regen runs inside the transaction, before Commit.
                    ed.Regen();
                    transaction.Commit();
                }

                // Shown only after the transaction commits; an exception goes to the catch and
                // skips this message.
                MessageBox.Show("All Entities' Z Coordinates Have Been Set To 0", "Done", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            catch (Exception)
            {
                ed.WriteMessage("Error in NSV Zremove");
                return;
            }
            finally
            {
                layerclass.LockLayers();
            }
        }

        /// <summary>
        /// Sets hatch transparency from a percentage and a choice between solid-pattern hatches and
        /// all patterns.
        /// </summary>
        [CommandMethod("NHAT")]
        public void HatchTransMain()
        {
            try
            {
                Initialize.INITIALIZE(PelnoFen.Enums.AppsNames.PlanPrep);
            }
            catch (Exception)
            {
                return;
            }

            // Set before any prompt, so transparency display stays on even if the user cancels
            // afterward.
            AcadApp.SetSystemVariable("TRANSPARENCYDISPLAY", 1);

            Document doc = AcadApp.DocumentManager.MdiActiveDocument;
            Autodesk.AutoCAD.DatabaseServices.Database HostDb = doc.Database;
            Editor ed = doc.Editor;

            LayerUtils layerclass = new LayerUtils();

            layerclass.UnlockLayers();

            PromptIntegerOptions op = new PromptIntegerOptions("\nEnter transparency %: ");
            op.UpperLimit = 100;
            op.LowerLimit = 0;
            op.DefaultValue = 90;
            PromptIntegerResult result = ed.GetInteger(op);
            // Cancelling here or at the keyword prompt locks the layers again before returning.
            if (result.Status != PromptStatus.OK)
            {
                layerclass.LockLayers();
                return;
            }
            int value = result.Value;
            // Converts the percentage to a byte that falls as the percentage rises: 0 gives 255,
            // 100 gives 0, and 90 gives 255 - 229.5 = 25.5, which Convert.ToByte rounds to 26.
            byte transValue = Convert.ToByte(255 - (value * 2.55));

            PromptKeywordOptions options = new PromptKeywordOptions("\nApply to:");
            // A keyword is one word: each is the first word of the name it shows.
            options.Keywords.Add("Solid", "Solid", "Solid pattern");
            options.Keywords.Add("All", "All", "All patterns");
            options.Keywords.Default = "Solid";

            PromptResult result1 = ed.GetKeywords(options);
            if (result1.Status != PromptStatus.OK)
            {
                layerclass.LockLayers();
                return;
            }

            // solid is true only for the Solid keyword and tells HatchTransparency which hatches
            // to change.
            bool solid = (result1.StringResult == "Solid") ? true : false;

            HatchTransparency.AssignNewValue(transValue, solid);

            layerclass.LockLayers();
            ed.Regen();
        }
        /// <summary>
        /// Labels ceiling hatches with elevation codes. It asks for units, lets the user edit the
        /// saved hatch-to-code dictionary, sets text properties, builds a block definition and
        /// inserts the labels, saving the dictionary after the edit and again after insertion.
        /// </summary>
        [CommandMethod("NCH")]
        public void CeilingHatchCodeMain()
        {
            try
            {
                Initialize.INITIALIZE(PelnoFen.Enums.AppsNames.PlanPrep);
            }
            catch (Exception)
            {
                return;
            }

            Document doc = AcadApp.DocumentManager.MdiActiveDocument;
            Database database = doc.Database;
            Editor ed = doc.Editor;

            LayerUtils layerclass = new LayerUtils();

            // The setting is null until something has been saved, so an empty dictionary is
            // created before it reaches the dialog.
            if (SavedData.Default.ElevationCodes is null)
            {
                SavedData.Default.ElevationCodes = new StringDictionary();
            }

            try
            {
                layerclass.UnlockLayers();

                PromptKeywordOptions options = new PromptKeywordOptions("Select unit");
                options.Keywords.Add("Imperial");
                options.Keywords.Add("Metric");
                // With AllowNone false, Enter alone is not accepted: only a keyword or Esc ends
                // the prompt.
                options.AllowNone = false;
                PromptResult result = ed.GetKeywords(options);
                if (result.Status != PromptStatus.OK)
                {
                    return;
                }

                // Starts as Metric, so a result matching neither case stays metric.
                Unit unit = Unit.Metric;
                switch (result.StringResult)
                {
                    case "Imperial": unit = Unit.Imperial; break;
                    case "Metric": unit = Unit.Metric; break;
                }

                StringDictionary hatchDict = SavedData.Default.ElevationCodes;

                FillHatchElevationDictionary fillHatchElevationDictionary = new FillHatchElevationDictionary(hatchDict);
                if (fillHatchElevationDictionary.Cancel) { return; }
                hatchDict = fillHatchElevationDictionary.HatchElevationDictionary;
                // Saved right after the dialog, so the edits persist even if a later step cancels
                // or throws.
                SavedData.Default.ElevationCodes = hatchDict;
                SavedData.Default.Save();

                SetTextProperties setTextProperties = new SetTextProperties(doc, _firstTime, unit);
                if (setTextProperties.Cancel) { return; }
                if (setTextProperties.ChangeText)
                {
                    _textProperties = setTextProperties.TextProperties;
                }

                // BlockDef takes the current text properties, dictionary and count, and returns
                // the definition id plus an updated count that is stored for the next run.
                BlockDef blockDef = new BlockDef(database, _textProperties, hatchDict, _blkDefCount);
                ObjectId id = blockDef.BlkDef;
                _blkDefCount = blockDef.BlkDefCount;


                InsertCodeCeiling InsertCodeCeiling = new InsertCodeCeiling(doc, hatchDict, _textProperties, id, unit);
                // The dictionary returned by InsertCodeCeiling replaces the saved one and is
                // written to settings again.
                hatchDict = InsertCodeCeiling.HatchDict;
                SavedData.Default.ElevationCodes = hatchDict;
                SavedData.Default.Save();

                _firstTime = false;

                return;
            }
            catch (System.Exception e)
            {
                doc.Editor.WriteMessage("\nNSV Error: " + e.Message);
                return;
            }
            finally
            {
                layerclass.LockLayers();
            }
        }

        /// <summary>
        /// Trims grid lines against a line the user draws. LINE, LWPOLYLINE and INSERT objects
        /// crossed by that line go to TrimEntities with it, and the drawn line is then removed.
        /// </summary>
        [CommandMethod("NTG")]
        public void TrimGridLine()
        {
            Document doc = AcadApp.DocumentManager.MdiActiveDocument;
            Autodesk.AutoCAD.DatabaseServices.Database db = doc.Database;
            Editor ed = doc.Editor;

            try
            {
                Initialize.INITIALIZE(PelnoFen.Enums.AppsNames.PlanPrep);
            }
            catch (Exception)
            {
                return;
            }

            LayerUtils layerclass = new LayerUtils();

            try
            {
                layerclass.UnlockLayers();
                Polyline trimBar = new Polyline();
                using (Transaction tra = db.TransactionManager.StartTransaction())
                {
                    Autodesk.AutoCAD.DatabaseServices.Line line = UserDraw.Line();
                    // A null line means nothing was drawn; returning here disposes the transaction
                    // without committing it.
                    if (line == null)
                    {
                        return;
                    }

                    Editor objEditor = ed;
                    Point3dCollection pts = new Point3dCollection();
                    pts.Add(line.StartPoint);
                    pts.Add(line.EndPoint);
                    
                    // The fence runs from the drawn line's start point to its end point, and the
                    // comma list in the filter matches any of the three DXF type names.
                    PromptSelectionResult result = objEditor.SelectFence(pts, new SelectionFilter(new TypedValue[] { new TypedValue((int)DxfCode.Start, "LINE,LWPOLYLINE,INSERT") }));
                    if (result.Status != PromptStatus.OK)
                    {
                        ed.WriteMessage("\nCould not select any object!");
                        return;
                    }

                    // TrimEntities does the trimming in its constructor; the instance is
                    // discarded.
                    new TrimEntities(line, new ObjectIdCollection(result.Value.GetObjectIds()));

                    ObjectIdCollection IDSToDelete = new ObjectIdCollection();
                    IDSToDelete.Add(line.ObjectId);
                    ObjectIdCollection IDsToDelete = IDSToDelete;
                    // The helper line is deleted after trimming, so only its effect on the crossed
                    // objects remains.
                    NSVLibUtils.ObjectsUtils.RemoveObject(db, IDsToDelete);
                    
                    ed.Regen();
                    tra.Commit();

                }
                return;
            }
            catch (Exception)
            {
                ed.WriteMessage("\nOperation failed");
                return;
            }
            finally { layerclass.LockLayers(); }
        }
    }
}
