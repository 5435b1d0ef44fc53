/*
 * Registers the AutoCAD commands of a sprinkler design tool. NSL, NPC and NSIT each build a room
 * model and then run sprinkler jigs in a loop until the user cancels. CheckNSL analyses sprinklers
 * the user selects and draws their coverage, cold soldering and object restriction graphics. NSHR
 * measures the shadow area of one sprinkler, NCP runs the ceiling pocket rule, and
 * DeleteNSVObjects hands off to a deletion prompt. Every command compares the active document with
 * _doc and calls Initialize.INITIALIZE and FormLoader.LoadActiveCommandForm first. The layout and
 * check commands end in finally blocks that clear the NSVObjectCollection singleton and the static
 * Structures fields and restore the saved drawing variables.
 */
using NSVLibUtils;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Design_Assistant.CeilingPocketApp;
using Design_Assistant.CheckNSLStuff;
using Design_Assistant.NSVObjects;
using Design_Assistant.Pendent;
using Design_Assistant.ShadowRuleApp;
using Design_Assistant.Sprinkler;
using GardaVik.Objects;
using PelnoFen.Enums;
using NorbeDor;
using Exception = System.Exception;
using Design_Assistant.CheckDALBENIAStuff;
using NSVObjectCollection = Design_Assistant.NSVObjects.NSVObjectCollection;

[assembly: CommandClass(typeof(Design_Assistant.CommandClass))]

namespace Design_Assistant;

public class CommandClass
{
    /// <summary>
    /// Last document a command ran in. When the active document differs, FormLoader.ActiveCommand
    /// is reset to None before the new command name is set, so command state from the other drawing
    /// is not reused.
    /// </summary>
    private Document _doc;
    /// <summary>
    /// Room walls and soffits for the running command. JigSprinkler reads this field, so the layout
    /// commands assign it before their jig loop and stop if it comes back null.
    /// </summary>
    private WallsAndSoffits _wallsAndSoffit { get; set; }

    [CommandMethod("NSL")]
    public void SprinklerLayout()
    {
        #region Disposable Wrapper COntext

        // The using declaration disposes the queue when the method exits, whichever path it takes.
        using var oDisposeQueue = new AcMgdLib.Diagnostics.DebugDisposable.DisposeQueue();
        oDisposeQueue.PurgeThreshold = 5000;
        var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
        var db = doc.Database;
        var ed = doc.Editor;
        // Runs only on the first command in a newly active document. Afterwards _doc matches and
        // the reset is skipped.
        if (_doc != doc)
        {
            FormLoader.ActiveCommand = CommandName.None;
            _doc = doc;
        }

        #endregion
        // If initialization throws, the command ends before any drawing variable is saved or
        // changed, so there is nothing to restore.
        try
        {
            FormLoader.ActiveCommand = CommandName.NSL;
            Initialize.INITIALIZE(AppsNames.NSV);
        }
        catch (Exception ex)
        {
            return;
        }

        // These values are put back in the finally block, so any change made while the command
        // runs is undone even on error or cancel.
        var PDMODE = db.Pdmode;
        var previousLineWeightState = db.LineWeightDisplay;
        bool orthomodeIsSet = db.Orthomode;

        {
            try
            {
                // Ortho is turned off for free placement in the jig. The finally block restores
                // the saved orthomodeIsSet value.
                db.Orthomode = false;
                // Returning here still runs the finally block, because the return is inside the
                // try.
                if (!FormLoader.LoadActiveCommandForm())
                    return;

                // A null result means no room was obtained, and the command ends without jigging.
                _wallsAndSoffit = WallsAndSoffitCreator.Create(true, false);
                if (_wallsAndSoffit == null) return;
                // Each pass runs one jig. "S" sets FormLoader.ShowForm and loops again. "O" calls
                // ObjectCreator.CreateObjects and loops again. Cancel leaves the loop. Any other
                // status, such as OK after a placement, starts the next pass.
                while (true)
                {
                    var result = JigSprinkler(doc);
                    if(result == null) return;
                    if (result.StringResult == "S") FormLoader.ShowForm = true;
                    if (result.StringResult == "O")
                        ObjectCreator.CreateObjects();
                    else if (result?.Status == PromptStatus.Cancel) break;
                    else if (result == null) throw new Exception("Handle this condition");
                }
            }
            catch (OperationCanceledException ocex) { return; }
            catch (Autodesk.AutoCAD.Runtime.Exception acex)
            {
                // AutoCAD runtime errors are shown in a message box. Any other exception is
                // written to the command line instead.
                MessageBox.Show(acex.Message, "Sprinkler Layout Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            catch (Exception ex)
            {
                var message = ex.Message;
                ed.WriteMessage(message, "Sprinkler Layout Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                // Clearing the collection singleton and the static wall and soffit structures
                // keeps data from this room out of the next command.
                var instance = NSVObjectCollection.GetInstance();
                instance.KillInstance();
                Structures.Wall = null;
                Structures.SoffitStructutes = null;

                db.Pdmode = PDMODE;
                db.Orthomode = orthomodeIsSet;
                db.LineWeightDisplay = previousLineWeightState;
            }
        }
    }

    /// <summary>
    /// NPC follows the NSL flow with three differences: it sets point display and lineweights,
    /// applies the chosen dimension style, and builds the room with different Create flags. It does
    /// not change ortho, and its cleanup clears only Structures.Wall.
    /// </summary>
    [CommandMethod("NPC")]
    public void CreatePCA()
    {
        using var oDisposeQueue = new AcMgdLib.Diagnostics.DebugDisposable.DisposeQueue();
        oDisposeQueue.PurgeThreshold = 5000;
        var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
        var db = doc.Database;
        var ed = doc.Editor;
        if (_doc != doc)
        {
            FormLoader.ActiveCommand = CommandName.None;
            _doc = doc;
        }
        try
        {
            FormLoader.ActiveCommand = CommandName.NPC;
            Initialize.INITIALIZE(AppsNames.NSV);
        }
        catch
        {
            return;
        }
        var PDMODE = db.Pdmode;
        var previousLineWeightState = db.LineWeightDisplay;

        try
        {
            // Points show as a circled cross while the command runs; finally puts the saved value back.
            db.Pdmode = 34;
            // Point display was already changed above, so an early return here relies on finally
            // to restore Pdmode.
            if (!FormLoader.LoadActiveCommandForm()) return;

            // LWDISPLAY is set to 1 so lineweights are visible, and the wall layer gets the weight
            // chosen on the form. finally restores the display setting but not the layer's
            // lineweight.
            if (InputData.UseLineWeight)
            {
                Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("LWDISPLAY", 1);
                LayerUtils.ChangeLineWeight("BRAVOTRAWall", InputData.LineWeight);
            }

            // Sets the default dimension style to the one selected on the form, before any
            // sprinkler is placed.
            SetDimension.SetDefaultDimension(InputData.DimStyle);

            _wallsAndSoffit = WallsAndSoffitCreator.Create(false, true);
            if (_wallsAndSoffit == null) return;
            while (true)
            {
                // Same loop as NSL: "S" reopens the form, "O" creates objects, and Cancel ends the
                // loop.
                var result = JigSprinkler(doc);
                if (result.StringResult == "S") FormLoader.ShowForm = true;
                if (result.StringResult == "O") ObjectCreator.CreateObjects();
                else if (result?.Status == PromptStatus.Cancel) break;
                else if (result == null) throw new Exception("Handle this condition");
            }
        }
        catch (OperationCanceledException ocex) { return; }
        catch (Autodesk.AutoCAD.Runtime.Exception acex)
        {
            // Both error kinds go to the command line, with different prefixes.
            ed.WriteMessage("\nCreate PCAform Autocad Error: " + acex.Message);
        }
        catch (Exception ex)
        {
            var message = ex.Message;
            ed.WriteMessage("\nCreate PCAform system Error" + message);
        }
        finally
        {
            var instance = NSVObjectCollection.GetInstance();
            instance.KillInstance();
            Structures.Wall = null;
            db.Pdmode = PDMODE;
            db.LineWeightDisplay = previousLineWeightState;
        }
    }

    /// <summary>
    /// Runs one placement jig and returns its prompt result. OSOPTIONS is saved, set to 1 for the
    /// jig, and restored in finally, even when the jig throws. The NSVObjectCollection is
    /// repopulated on every call, so each pass of a command loop sees a fresh collection.
    /// centerPoints reaches only the pendent jig, and the sidewall jig ignores it.
    /// </summary>
    public PromptResult JigSprinkler(Document doc, List<Point3d> centerPoints = null)
    {
        var osnapOption = Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("OSOPTIONS");
        Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("OSOPTIONS", 1);
        try
        {
            var instance = NSVObjectCollection.GetInstance();
            instance.Populate();
            switch (InputData.SprinklerOrientation)
            {
                case SprinklerOrientation.Pendent:
                    // The room's sprinkler state is set before either jig is built, from the same
                    // _wallsAndSoffit that the command assigned.
                    _wallsAndSoffit.SetSprinkler();
                    var jigPendantSprinkler = new JigPendantSprinkler(_wallsAndSoffit, false, centerPoints);
                    return jigPendantSprinkler.Move();
                case SprinklerOrientation.Sidewall:
                    _wallsAndSoffit.SetSprinkler();
                    var jigSidewallSprinkler = new JigSidewallSprinkler(_wallsAndSoffit);
                    return jigSidewallSprinkler.Move();
                // Orientations other than Pendent and Sidewall end the jig with an exception,
                // which the calling command's catch reports.
                default:
                    throw new Exception("unhandled jig condition");
            }
        }
        catch (Exception ex) { throw ex; }
        finally
        {
            Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("OSOPTIONS", osnapOption);
        }
    }

    /// <summary>
    /// NSIT places sprinklers with the jig offered the centres of ceiling tiles laid out inside the
    /// room.
    /// </summary>
    [CommandMethod("NSIT")]
    public void SprinklerInTile()
    {
        using var oDisposeQueue = new AcMgdLib.Diagnostics.DebugDisposable.DisposeQueue();
        oDisposeQueue.PurgeThreshold = 5000;
        var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
        var db = doc.Database;
        var ed = doc.Editor;
        if (_doc != doc)
        {
            FormLoader.ActiveCommand = CommandName.None;
            _doc = doc;
        }
        try
        {
            FormLoader.ActiveCommand = CommandName.NSIT;
            Initialize.INITIALIZE(AppsNames.NSV);
        }
        catch
        {
            return;
        }

        var PDMODE = db.Pdmode;
        var previousLineWeightState = db.LineWeightDisplay;
        {
            try
            {
                // Returning here still runs finally, which restores Pdmode and lineweight display.
                if (!FormLoader.LoadActiveCommandForm()) return;

                if (InputData.UseLineWeight)
                {
                    Autodesk.AutoCAD.ApplicationServices.Core.Application.SetSystemVariable("LWDISPLAY", 1);
                    LayerUtils.ChangeLineWeight("BRAVOTRAWall", InputData.LineWeight);
                }

                SetDimension.SetDefaultDimension(InputData.DimStyle);

                _wallsAndSoffit = WallsAndSoffitCreator.Create(false, false);
                if (_wallsAndSoffit == null) return;

                // A tile polyline is defined and used to find tile centres inside the room wall
                // polyline. The centres are computed before the tile is erased.
                var tileGen = new Tile();
                tileGen.Define();
                var tile = tileGen.Polyline;
                var points = TileCenterFinder.FindTilesCenter(tile, _wallsAndSoffit.RoomWalls.Polyline);
                // The tile outline is only input to the centre finder, so it is erased and
                // committed in its own transaction, and only the points remain.
                using (var trans = db.TransactionManager.StartTransaction())
                {
                    var tileObject = trans.GetObject(tile.ObjectId, OpenMode.ForWrite);
                    tileObject.Erase();
                    trans.Commit();
                }

                // The points are copied into a List<Point3d> because that is the parameter type
                // JigSprinkler takes.
                var pts = new List<Point3d>();
                foreach (Point3d point in points)
                    pts.Add(point);

                while (true)
                {
                    // The same centre list is passed on every pass, so each jig gets the full set
                    // of tile centres.
                    var result = JigSprinkler(doc, pts);
                    if (result.StringResult == "S") FormLoader.ShowForm = true;
                    if (result.StringResult == "O") ObjectCreator.CreateObjects();
                    else if (result?.Status == PromptStatus.Cancel) break;
                    else if (result == null) throw new Exception("Handle this condition");
                }
            }
            catch (Exception ex)
            {
                ed.WriteMessage("Error occured: " + ex.Message);
            }
            finally
            {
                var instance = NSVObjectCollection.GetInstance();
                instance.KillInstance();
                Structures.Wall = null;
                db.Pdmode = PDMODE;
                db.LineWeightDisplay = previousLineWeightState;
            }
        }
    }
    /// <summary>
    /// CheckNSL checks existing sprinklers against the layout rules and draws the results. It has
    /// no outer catch, so exceptions from the analysis propagate to AutoCAD after finally restores
    /// state.
    /// </summary>
    [CommandMethod("CheckNSL")]
    public void CheckNSL()
    {
        var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
        var ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;
        var database = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;
        if (_doc != doc)
        {
            FormLoader.ActiveCommand = CommandName.None;
            _doc = doc;
        }
        try
        {
            FormLoader.ActiveCommand = CommandName.CheckNSL;
            Initialize.INITIALIZE(AppsNames.NSV);
        }
        catch
        {
            return;
        }

        var PDMODE = database.Pdmode;
        var previousLineWeightState = database.LineWeightDisplay;

        {

            try
            {
                if (!FormLoader.LoadActiveCommandForm()) return;

                ObjectIdCollection allSprinklercollection = new ObjectIdCollection();
                var _soffitCentroid = new Point3d();

                #region Selecting Sprinklers to apply rule to

                // The selector supplies the sprinkler ids and the walls and soffits that surround
                // them.
                try
                {
                    var selector = new SprinklerSelector();
                    if (selector.SelectOnScreen())
                    {
                        allSprinklercollection = selector.GetObjectIds;
                        _soffitCentroid = selector.WallsCentroid;
                    }
                    else
                    {
                        // Returning here still runs the outer finally.
                        ed.WriteMessage("\nOperation canceled!");
                        return;
                    }

                    _wallsAndSoffit = selector.WallsAndSoffit;

                }
                catch (Exception ex)
                {
                    ed.WriteMessage("\n\n\nError occured: " + ex.Message);
                    return;
                }
                // A successful selection that yields no room is treated as an error, and the
                // analysis stops.
                if (_wallsAndSoffit == null) throw new Exception("Error in getting wallsAndSoffit");
                #endregion

                // -1 stays in place when the small room rule is not used, either for sidewall
                // sprinklers or when the rule is not applicable or not applied. It is passed to
                // every later region and coverage call.
                var smallRoomRotation = -1d;
                var smallRoom = new SmallRoom(_wallsAndSoffit);
                if (InputData.SprinklerOrientation != SprinklerOrientation.Sidewall && smallRoom.IsApplicable && smallRoom.Apply)
                {
                    // The user picks the small room PCA direction. Cancelling that prompt yields
                    // 0, the same value as "Down".
                    smallRoomRotation = PromptSmallRoomRotation();
                }

                // CeilingPocketSetting.ShouldForce is static. Once it is true this check is
                // skipped on later runs, and the flag stays true until something else sets it. For
                // sidewall sprinklers it is left untouched.
                if(InputData.SprinklerOrientation != SprinklerOrientation.Sidewall &&  !CeilingPocketSetting.ShouldForce)
                {
                    var ceilingPocket = new CeilingPocket(_wallsAndSoffit);
                    if (ceilingPocket.IsApplicable && ceilingPocket.Apply) CeilingPocketSetting.ShouldForce = true;
                    else CeilingPocketSetting.ShouldForce = false;
                }

                #region collecting sprinkler centroids
                // Sidewall positions are corrected by a new SprinklerPositionAdjuster for each
                // block. Pendent positions use the block insertion point as is.
                var sprinklerCenteroids = new Point3dCollection();
                using (var trans = database.TransactionManager.StartTransaction())
                {
                    foreach (ObjectId id in allSprinklercollection)
                    {
                        var blkc = trans.GetObject(id, OpenMode.ForWrite) as BlockReference;
                        if (InputData.SprinklerOrientation == SprinklerOrientation.Sidewall)
                        {
                            var sidewallSprinklerCentroidAdjuster = new SprinklerPositionAdjuster(_wallsAndSoffit);
                            var correctedSprinklerCentroid = sidewallSprinklerCentroidAdjuster.AdjustPoint(blkc.Position);
                            sprinklerCenteroids.Add(correctedSprinklerCentroid);
                        }
                        else sprinklerCenteroids.Add(blkc.Position);
                    }
                    trans.Commit();
                }
                #endregion

                // The combined area, coverages and cold soldering circles all come from the same
                // centroid list and rotation, so they describe the same layout.
                var combinedArea = CombinedArea.GetRegion(sprinklerCenteroids, _wallsAndSoffit, smallRoomRotation);
                var walls = Structures.Wall;
                var coveragesList = CoverageFinder.Find(sprinklerCenteroids, _wallsAndSoffit, combinedArea, smallRoomRotation);

                var coldSolderingCheck = new ColdSolderingCheck(_wallsAndSoffit);
                // ConstructSprinklers is called again further down, so cold soldering and object
                // restrictions each work on their own sprinkler set.
                var coldSolderingStuff = coldSolderingCheck.FindCricles(CoverageFinder.ConstructSprinklers(sprinklerCenteroids, _wallsAndSoffit, combinedArea, smallRoomRotation));

                // The three kinds of graphics are drawn first. MoveSprinklersToTop runs last,
                // after all new hatches have been added.
                DrawColdSolderingStuff(coldSolderingStuff);
                DrawCoverages(coveragesList);
                DrawObjectRestrictions(CoverageFinder.ConstructSprinklers(sprinklerCenteroids, _wallsAndSoffit, combinedArea, smallRoomRotation));
                EntityAppender.MoveSprinklersToTop(_wallsAndSoffit.RoomWalls.Polyline);
            }
            finally
            {
                var instance = NSVObjectCollection.GetInstance();
                instance.KillInstance();
                Structures.Wall = null;
                database.Pdmode = PDMODE;
                database.LineWeightDisplay = previousLineWeightState;
            }
        }
    }

    /// <summary>
    /// Draws the restricted and intermediate zone hatches of every object attached to each
    /// sprinkler. Null objects are skipped, and each hatch is drawn only when its region exists.
    /// </summary>
    private void DrawObjectRestrictions(IEnumerable<AbstractSprinkler> sprinklers)
    {
        var db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;
        foreach(var sprinkler in sprinklers)
        {
            foreach(var nsvObject in sprinkler.NSVObjects)
            {
                if (nsvObject != null)
                {
                    if (nsvObject.Zone.RestrictedRegion != null) ObjectsUtils.DrawObjects(db, nsvObject.Zone.RestrictedHatch);
                    if (nsvObject.Zone.IntermediateRegion != null) ObjectsUtils.DrawObjects(db, nsvObject.Zone.IntermediateHatch);
                }
            }

        }

    }

    /// <summary>
    /// NSHR asks for one sprinkler block, finds its room, and decides whether it is pendent or
    /// sidewall. It then reports and draws the part of its potential coverage area that is not in
    /// shadow.
    /// </summary>
    [CommandMethod("NSHR")]
    public void shadowRule()
    {
        var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
        if (_doc != doc)
        {
            FormLoader.ActiveCommand = CommandName.None;
            _doc = doc;
        }
        try
        {
            FormLoader.ActiveCommand = CommandName.NSHR;
            Initialize.INITIALIZE(AppsNames.NSV);
        }
        catch
        {
            return;
        }
        var database = doc.Database;
        var ed = doc.Editor;
        if (!FormLoader.LoadActiveCommandForm()) return;
        var promptEntityOptions = new PromptEntityOptions("\nSelect a sprinkler within defined walls");
        // With AllowNone, pressing Enter returns status None, and the status check below ends the
        // command.
        promptEntityOptions.AllowNone = true;
        promptEntityOptions.AllowObjectOnLockedLayer = false;
        promptEntityOptions.SetRejectMessage("\nOnly block references accepted");
        promptEntityOptions.AddAllowedClass(typeof(BlockReference), true);
        var selectedBlockRef = ed.GetEntity(promptEntityOptions);
        if (selectedBlockRef.Status != PromptStatus.OK) return;

        using (var trans = database.TransactionManager.StartTransaction())
        {
            var sprinkler = trans.GetObject(selectedBlockRef.ObjectId, OpenMode.ForWrite) as BlockReference;
            var structures = WallsAndSoffitFinder.Find(sprinkler.Position, true, true);
            {
                //Need to determine if sprinkler is pendent or sidewall we need this knowwldge when we find walls below the sprinkler

                if (SprinklerOrientationFinder.IsSprinklerPendent(sprinkler, structures.RoomWalls.Polyline, structures.SoffitStructures))
                {
                    // The detected orientation is written to the shared InputData. Later commands
                    // and the PCA built below use it.
                    InputData.SprinklerOrientation = SprinklerOrientation.Pendent;
                    structures.SetSprinkler(sprinkler.Position);
                }
                else
                {
                    InputData.SprinklerOrientation = SprinklerOrientation.Sidewall;
                    structures.SetSprinkler(sprinkler.Position);
                }
                // The PCA is built from the form settings, then rotated to the room's sprinkler
                // rotation and placed at the block position.
                var pca = new PotentialCoverageArea.PCA(InputData.Unit, InputData.SprinklerType, InputData.SprinklerOrientation, InputData.PendentSpacing, InputData.SidewallSpacing, InputData.PendentCoverage, InputData.SidewallCoverage);
                pca.Rotation = structures.SprinklerRotation;
                pca.Position = sprinkler.Position;

                var shadowRegion = ShadowUtils.Calculate(structures.RoomWalls.Polyline, sprinkler.Position, pca.Polyline, false);
                // An empty shadow means nothing blocks this sprinkler, so nothing is drawn and the
                // transaction is not committed.
                if (shadowRegion.Area == 0)
                {
                    ed.WriteMessage("\nNo shadow defined for the selected sprinkler");
                    return;
                }
                // The PCA is clipped to the room region, and the shadow is clipped to that result.
                // The reported area therefore counts only shadow inside both. For example,
                // 2,500,000 mm² / 1e6 = 2.5 m², and 288 in² / 144 = 2 ft².
                var finalPCA = pca.Region.Clone() as Region;
                finalPCA.BooleanOperation(BooleanOperationType.BoolIntersect, structures.RoomWalls.Region);
                shadowRegion.BooleanOperation(BooleanOperationType.BoolIntersect, finalPCA.Clone() as Region);
                var unitText = "";
                var area = shadowRegion.Area;
                if (InputData.Unit == Unit.mm)
                {
                    area = area / 1e6;
                    unitText = "m²";
                }
                else
                {
                    area = area / 144;
                    unitText = "ft²";
                }

                ed.WriteMessage($"shadow area is: {Math.Round(area, 2)} {unitText}");

                // Subtracting the shadow leaves the covered part of the clipped PCA, which is
                // hatched. A label with the shadow area is placed at the sprinkler.
                finalPCA.BooleanOperation(BooleanOperationType.BoolSubtract, shadowRegion.Clone() as Region);
                Hatch hatch = finalPCA.ToHatch(150, 50);
                ObjectsUtils.DrawObjects(database, hatch);
                var txt = new DBText();
                txt.Position = sprinkler.Position;
                txt.TextString = $"Shadow: {Math.Round(area, 2)} {unitText}";
                txt.Height = InputData.Unit == Unit.mm? 90 : 3.5;
                ObjectsUtils.DrawObjects(database, txt);
                // This commit is reached only after drawing. The early return for a zero-area
                // shadow leaves the transaction uncommitted, so disposing it aborts it.
                trans.Commit();
            }
        }
    }

    /// <summary>
    /// Builds the room and runs the text dragger only when the ceiling pocket rule is both
    /// applicable and applied. There is no cleanup block here.
    /// </summary>
    [CommandMethod("NCP")]
    public void CeilingPocketRule()
    {
        var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
        if (_doc != doc)
        {
            FormLoader.ActiveCommand = CommandName.None;
            _doc = doc;
        }
        try
        {
            FormLoader.ActiveCommand = CommandName.NCP;
            Initialize.INITIALIZE(AppsNames.NSV);
        }
        catch
        {
            return;
        }
        var ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;
        if (!FormLoader.LoadActiveCommandForm()) return;
        var wallsAndSoffit = WallsAndSoffitCreator.Create(true, false);
        if (wallsAndSoffit == null) return;
        if (wallsAndSoffit.CeilingPocketRule.IsApplicable)
        {
            if (wallsAndSoffit.CeilingPocketRule.Apply)
            {
                var jig = new JigDBtext();
                jig.Dragger();
            }
        }
        else ed.WriteMessage("Ceiling Pocket Not applicable");
    }

    /// <summary>
    /// All prompting and deletion happen inside PromptObjectDeletion.Prompt.
    /// </summary>
    [CommandMethod("DeleteNSVObjects")]
    public  void DeleteObjects()
    {
        PromptObjectDeletion.Prompt();
    }
    /// <summary>
    /// Puts each non-null cold soldering entity on the Debug layer before drawing it.
    /// </summary>
    private void DrawColdSolderingStuff(List<Entity> coldSolderingStuff)
    {
        var db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;
        foreach (var solderingStuff in coldSolderingStuff)
        {
            if (solderingStuff != null)
            {
                solderingStuff.Layer = NSVLayers.Debug.ToString();
                ObjectsUtils.DrawObjects(db, solderingStuff);
            }
        }
    }

    /// <summary>
    /// Returns the small room PCA rotation in radians: Up is π, Down is 0, Left is 3π/2 (270° ≈
    /// 4.712) and Right is π/2. Cancel returns 0, and any other non-OK status throws. The value
    /// after the keyword checks is π, the same as Up.
    /// </summary>
    private double PromptSmallRoomRotation()
    {
        var ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;
        var options = new PromptKeywordOptions("Rotation of smallRoom PCA[Up/Down/Left/Right]", "Up Down Left Right");
        var result = ed.GetKeywords(options);
        if (result.Status == PromptStatus.Cancel) return 0;
        if (result != null && result.Status != PromptStatus.OK) throw new Exception("prompt error");
        //We handle the below only when PromptResult != null and PromptStatus.OK
        if (result.StringResult == "Up") return 180.0.ToRadians();
        else if (result.StringResult == "Down") return 0;
        else if (result.StringResult == "Left") return 270.0.ToRadians();
        else if (result.StringResult == "Right") return 90.0.ToRadians();
        return 3.141592653589793;
    }

    /// <summary>
    /// With MergeHatches set, all non-null coverage regions are united and hatched once. Otherwise
    /// each non-null region gets its own hatch. Every hatch goes on the Debug layer.
    /// </summary>
    private void DrawCoverages(List<Region> coverageList)
    {
        var db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;

        if (InputData.MergeHatches)
        {
            var union = new Region();
            foreach (var region in coverageList) if (region != null) union.BooleanOperation(BooleanOperationType.BoolUnite, region);

            var hatch = union.ToHatch(150, 60);
            hatch.Layer = NSVLayers.Debug.ToString();
            ObjectsUtils.DrawObjects(db, hatch);
        }
        else
        {
            foreach (var cov in coverageList)
            {
                if (cov == null) continue;
                var hatch = cov.ToHatch(150, 60);
                hatch.Layer = NSVLayers.Debug.ToString();
                ObjectsUtils.DrawObjects(db, hatch);
            }
        }
    }
}
