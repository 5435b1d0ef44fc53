/*
 * Registers three AutoCAD commands that share one input form, the static InputData settings and
 * the singleton obstruction collections. NBC loads obstructions, then lets the user jig pendant
 * sprinklers into place one after another, asking for a new sprinkler after each placement until
 * the form returns none. It saves AUTOSNAP and LWDISPLAY first and restores them at the end.
 * CheckNBC picks existing sprinkler blocks on screen, optionally creates objects, and draws each
 * sprinkler's coverage hatch, cold-soldering results and zone hatches inside one transaction.
 * BeamSpec prints the BeamRuleApp xdata of selected polylines. Both sprinkler commands reset
 * shared obstruction and invalid-beam state in finally, so it does not carry into the next run.
 */
using static AcMgdLib.Diagnostics.DebugDisposable;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using AutomaticBeamRule.Models;
using AutomaticBeamRule.ObstructionObjects;
using Design_Assistant;
using PelnoFen;
using NorbeDor;
using NSVLibUtils;
using ObjectsUtils = NSVLibUtils.ObjectsUtils;
using GardaVik.Objects;
using System;
using System.Collections.Generic;
using System.Linq;

[assembly: CommandClass(typeof(AutomaticBeamRule.CommandClass))]

namespace AutomaticBeamRule
{
    public class CommandClass
    {
        /// <summary>
        /// Kept on the instance between command runs. While it still holds a sprinkler, NBC and
        /// CheckNBC skip the dialog and reuse that choice.
        /// </summary>
        BeamRuleInputForm _form;
        [CommandMethod("NBC")]
        public void RunCommand()
        {
            // If initialization throws, the command ends silently with no message.
            try
            {
                Initialize.INITIALIZE(Enums.AppsNames.Design_Assistant);
            }
            catch
            {
                return;
            }
            Document doc = Application.DocumentManager.MdiActiveDocument;

            Editor ed = doc.Editor;
            Database db = doc.Database;

                using (DisposeQueue dispose = new DisposeQueue())
                {
                    // Runs outside the try below, so an exception here leaves the command without
                    // the cleanup in finally.
                    BeamFixer.FixVisualWidth(doc);
                    // Both values are read before anything changes them, so the finally block can
                    // put back what the user had.
                    object originalAutoSnapValue = Application.GetSystemVariable("AUTOSNAP");
                    object originalLwDsiplay = Application.GetSystemVariable("LWDISPLAY");
                    try
                    {
                    // Changed only inside the try, so the saved value is restored on every exit
                    // path, including the early returns.
                    Application.SetSystemVariable("AUTOSNAP", 55);
                    doc.LockDocument();
                    // The dialog appears only when there is no stored choice. Cancelling it leaves
                    // Sprinkler null and returns, and the finally still runs.
                    if (_form == null || _form.Sprinkler == null)
                    {
                        _form = new("Insert Sprinkler");
                        _form.ShowDialog();
                        if (_form.Sprinkler == null)
                        {
                            return;
                        }
                    }
                    // Obstructions are gathered once before the placement loop and are not
                    // refreshed inside it.
                    ObstructionObjectCollection.GetInstance().Populate();
                    NSVObjectCollection.GetInstance();
                    ObstructionSelector.SelectExistingObstructions();

                    SetDimension.SetDefaultDimension(InputData.DimStyle);

                    
                        // The first pass uses the sprinkler already in _form, and each later pass
                        // uses the one picked in the dialog at the end of the previous pass. A
                        // false from Move ends the loop, and so does a dialog that returns no
                        // sprinkler.
                        do
                        {
                            if (InputData.UseLineweight)
                            {
                                // LWDISPLAY is forced on only when lineweights are used. It is
                                // restored in finally either way.
                                Application.SetSystemVariable("LWDISPLAY", 1);
                                LayerUtils.ChangeLineWeight("BRAVOTRAWall", InputData.LineWeight);
                            }
                            var jigPendantSprinker = new JigPendantSprinkler(doc, _form.Sprinkler);
                            if (!jigPendantSprinker.Move())
                                break;
                            // A fresh form replaces the old one, so _form ends the command holding
                            // the last dialog's result. If the user cancelled, Sprinkler is null
                            // and the next run shows the dialog again.
                            _form = new("Insert Srpinkler");
                            _form.ShowDialog();
                        
                        } while (_form.Sprinkler != null);

                    }
                    catch (OperationCanceledException)
                    {
                        // Any exception, cancellation included, ends the command without a
                        // message, and cleanup is left to finally.
                        return;
                    }
                    catch (System.Exception)
                    {
                        return;
                    }
                    finally
                    {
                        // Runs on every exit from the try, including the return taken when the
                        // first dialog is cancelled.
                        Application.SetSystemVariable("AUTOSNAP", originalAutoSnapValue);
                        Application.SetSystemVariable("LWDISPLAY", originalLwDsiplay);
                        Models.Obstructions.GetInstance().Clear();
                        NSVObjectCollection.GetInstance().KillInstance();
                        // Beams highlighted as invalid during placement are unhighlighted and the
                        // list is emptied, so the next command starts with none.
                        foreach (var beam in InputData.InvalidBeams)
                            beam.Unhighlight();
                        InputData.InvalidBeams.Clear();
                    }
                }
            
        }

        /// <summary>
        /// Selects a polyline and copies this to AUTOCAD command line
        /// </summary>
        [CommandMethod("BeamSpec")]
        public void readData()
        {
            try
            {
                Initialize.INITIALIZE(Enums.AppsNames.Design_Assistant);
            }
            catch
            {
                return;
            }
            Editor edt = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;
            // create a user friendly command prompt
            PromptSelectionOptions pso = new PromptSelectionOptions();
            pso.MessageForAdding = "\nSelect obsticle to extract XData:";
            

            // Define the criteria for filtering the geometry. 
            TypedValue[] filterType = new TypedValue[2];
            // Only lightweight polylines that carry BeamRuleApp xdata can be picked.
            filterType.SetValue(new TypedValue((int)DxfCode.Start, "LWPOLYLINE"), 0);
            filterType.SetValue(new TypedValue((int)DxfCode.ExtendedDataRegAppName, "BeamRuleApp"), 1);
            // To apply the filter when selecting the geometry we assign a SelectionFilter object to an SelectionSet object. 
            SelectionFilter filterX = new SelectionFilter(filterType);
            // When the PromptSelectionResult object is generated we will loop through the qualifying geometry.
            // Store he result in a PromptSelectionResult object
            PromptSelectionResult selRes = edt.GetSelection(filterX);
            // If the prompt status is OK, objects were selected  
            if (selRes.Status != PromptStatus.OK)
            {
                // Also reached when the user cancels or the selection is empty.
                edt.WriteMessage("\nNo obsticle object exist in currest selection");
                return;
            }
            else
            {
                ObjectIdCollection idCol = new ObjectIdCollection(selRes.Value.GetObjectIds());

                foreach (ObjectId selId in idCol) 
                {

                    try
                    {
                        // Stays 0 when no width entry parses, which suppresses the A value lines
                        // below.
                        double width = 0;
                        // Get the xdata for the line.		
                        TypedValue[] enAttList = XDataUtil.ReadXData(selId, "BeamRuleApp");
                        foreach (TypedValue item in enAttList )
                        {
                            // Every string entry except the avalue ones is echoed. An entry
                            // containing width is parsed by skipping the word and one separator
                            // character, e.g. "width=300" gives 300.
                            if (item.TypeCode == (short)DxfCode.ExtendedDataAsciiString 
                                && ((string)item.Value).ToLower().Contains("avalue") == false)
                            {
                                edt.WriteMessage("\n" + item.Value);
                                if (((string)item.Value).ToLower().Contains("width") == true)
                                {
                                    double.TryParse(((string)item.Value).Substring("width".Length + 1),out width);
                                }
                            }
                        }
                        // A values are printed only once a positive width is known, and each is
                        // reduced by half the width, e.g. "avalue=1000" with width 300 prints 850.
                        if (width > 0)
                        {
                            foreach (TypedValue item in enAttList)
                            {
                                double  a;
                                if (item.TypeCode == (short)DxfCode.ExtendedDataAsciiString
                                    && ((string)item.Value).ToLower().Contains("avalue") == true && double.TryParse(((string)item.Value).Substring("avalue".Length + 1), out a) )
                                {
                                    edt.WriteMessage($"\nA value:{a - width/2}");
                                }
                            }
                        }
                    }
                    catch (System.Exception ex)
                    {
                        // An error on one polyline is reported, and the loop goes on with the
                        // next.
                        edt.WriteMessage("\nError : " + ex.Message + " ");
                    }

                }
            }
        }

        [CommandMethod("CheckNBC")]
        public void CheckDesign()
        {
            try
            {
                Initialize.INITIALIZE(Enums.AppsNames.Design_Assistant);
            }
            catch
            {
                return;
            }
            Document doc = Application.DocumentManager.MdiActiveDocument;

            Database db = doc.Database;
            Editor ed = doc.Editor;
            try
            {
                // Same reuse rule as NBC: the dialog appears only when _form holds no sprinkler.
                if (_form == null || _form.Sprinkler == null)
                {
                    _form = new("Select Sprinkler");
                    _form.ShowDialog();
                    if (_form.Sprinkler == null)
                    {
                        return;
                    }
                }
                SprinklerSelector sprinklerSelector = new SprinklerSelector();
                // Returning here still runs the finally below.
                if (!sprinklerSelector.SelectOnScreen())
                    return;
                ObstructionSelector.SelectExistingObstructions();
                // Asks whether to create objects before the transaction opens. The answer decides
                // whether the NSV object collection is repopulated.
                ObjectCreator();
                using (Transaction tr = db.TransactionManager.StartTransaction())
                {
                    ObjectIdCollection uBIds = new ObjectIdCollection(), notUBIds = new ObjectIdCollection();
                    List<Sprinkler> sprinklers = new List<Sprinkler>();
                    List<Entity> res = new List<Entity>();
                    // Each selected block reference is evaluated on its own. A failure on one is
                    // reported and its block highlighted, and the loop moves on.
                    foreach (var item in sprinklerSelector.SprinklerIds)
                    {
                        try
                        {
                            BlockReference ent = tr.GetObject(item, OpenMode.ForWrite) as BlockReference;

                            Sprinkler sprinkler = new Sprinkler();
                            sprinkler.Position = ent.Position;
                            // The setter refuses a point in an object's restricted zone: for such a
                            // sprinkler only that zone is drawn (after the loop), no coverage.
                            if (sprinkler.Position != ent.Position)
                            {
                                sprinklers.Add(sprinkler);
                                continue;
                            }
                            // The coverage hatch is drawn only when it exists and has a positive
                            // area.
                            var hatch = sprinkler.CoveredHatch;
                            if (hatch != null && hatch.Area > 0)
                                ObjectsUtils.DrawObjects(new Entity[] { hatch });

                            // Built with all selected IDs, so the current sprinkler is checked
                            // against the whole selection. Its result entities are collected and
                            // drawn after the loop.
                            ColdSoldering coldSoldering = new ColdSoldering(sprinklerSelector.SprinklerIds);
                            coldSoldering.FindCriticalSprinklers(sprinkler);

                            res.AddRange(coldSoldering.Result);
                            // The Item1 flag sorts the sprinkler into either the under-beam list
                            // or the not-under-beam ID list.
                            if (sprinkler.IsUnderBeam.Item1)
                                uBIds.Add(ent.ObjectId);
                            else
                                notUBIds.Add(ent.ObjectId);
                            sprinklers.Add(sprinkler);
                        }
                        catch (System.Exception ex)
                        {
                            ed.WriteMessage("\nError while determining coverage area for highlighted sprinkler: " + ex.Message + "\n");
                            (tr.GetObject(item, OpenMode.ForWrite) as Entity).Highlight();
                        }
                    }
                    foreach (var item in res)
                        ObjectsUtils.DrawObjects(new Entity[] { item });

                    // Zone hatches are drawn for every sprinkler in the list, including those
                    // whose position was refused above.
                    DrawObjectRestrictions(sprinklers);
                    tr.Commit();
                }
            }
            catch (System.Exception)
            {
                // Any failure outside the per-sprinkler loop, selection included, ends with this
                // one generic message.
                ed.WriteMessage("\nError ocured in check NBC");
                return;
            }
            finally
            {
                // Only obstructions and invalid beams are reset here; the NSV object collection is
                // not reset.
                Models.Obstructions.GetInstance().Clear();
                foreach (var beam in InputData.InvalidBeams)
                    beam.Unhighlight();
                InputData.InvalidBeams.Clear();
            }
            
        }
        /// <summary>
        /// Draws the restricted and intermediate zone hatches of each sprinkler linked to an NSV
        /// object, skipping any zone whose region is null. Sprinklers with no NSV object add
        /// nothing.
        /// </summary>
        private void DrawObjectRestrictions(IEnumerable<Sprinkler> sprinklers)
        {
            Database db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;

            foreach (var sprk in sprinklers)
            {
                if (sprk.NSVObject != null)
                {
                    if (sprk.NSVObject.Zone.RestrictedRegion != null)
                    {
                        ObjectsUtils.DrawObjects(db, new Entity[] { sprk.NSVObject.Zone.RestrictedHatch });
                    }
                    if (sprk.NSVObject.Zone.IntermediateRegion != null)
                    {
                        ObjectsUtils.DrawObjects(db, new Entity[] { sprk.NSVObject.Zone.IntermediateHatch });
                    }
                }
            }
        }
        /// <summary>
        /// Returns true when the list already has an entity of the same kind at the same spot.
        /// Texts are matched by Position and circles by Center, and any other entity type returns
        /// false.
        /// </summary>
        private bool DoesExist(Entity ent, List<Entity> coldSoldering)
        {
            var text = ent as DBText;
            // The else pairs with this outer if, so every non-text entity goes to the circle test.
            if (text != null)
                foreach (var item in coldSoldering)
                {
                    var dtext = item as DBText;
                    if (dtext != null && text.Position == dtext.Position)
                        return true;
                }
            else
            {
                var cir = ent as Circle;
                if (cir != null)
                    foreach (var item in coldSoldering)
                    {
                        var dcir = item as Circle;
                        if (dcir != null && cir.Center == dcir.Center)
                            return true;
                    }
            }
            return false;
        }
        /// <summary>
        /// Offers to create objects. Cancelling the prompt or answering No changes nothing, while
        /// Yes creates them without walls and then repopulates the NSV object collection.
        /// </summary>
        private void ObjectCreator()
        {
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            // Constructed before the prompt, using the unit from InputData.
            ObjectsDefiner objDef = new ObjectsDefiner(InputData.Unit);
            PromptResult res = ed.GetKeywords("\nCreate Objects?[Yes/No]", new string[] { "Yes", "No" });
            if (res.Status != PromptStatus.OK)
                return;
            else if (res.StringResult == "No")
                return;
            objDef.CreateObjectsWithoutWall();
            NSVObjectCollection.GetInstance().Populate();
        }
    }
}
