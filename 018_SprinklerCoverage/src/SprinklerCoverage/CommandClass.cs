/*
 * Defines three AutoCAD commands for the coverage display. NTSC flips the visibility of the
 * hatches on the BRAVOTRALayout layer. NAC collects settings through a dialog, lets the user pick
 * sprinklers, draws each one's results, and then restores the view and display state. ToggleACA
 * passes a chosen keyword to Toggler. Each command first calls the initialisation routine and ends
 * silently if it throws; NAC and ToggleACA both call Toggler with the keywords Covered, Sprinkler,
 * Bounding and Info inside an open transaction.
 */
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using System;
using Autodesk.AutoCAD.Geometry;
using AcAp = Autodesk.AutoCAD.ApplicationServices.Application;
using AcMgdLib.Diagnostics;
using NSVLibUtils;

[assembly: CommandClass(typeof(SprinklerCoverage.CommandClass))]

namespace SprinklerCoverage;

public class CommandClass
{
    /// <summary>
    /// Works in two passes. The first hides every visible hatch and records whether any was hidden;
    /// only when none was visible does the second pass show them all. So a mix of visible and
    /// hidden hatches ends all hidden, and a fully hidden set ends all shown.
    /// </summary>
    [CommandMethod("NTSC")]
    public void ToggleCoverageMain()
    {
        try{NorbeDor.Initialize.INITIALIZE(PelnoFen.Enums.AppsNames.BRAVOTRACoverageVisualizer);}
        catch {return;}

        Document doc = Application.DocumentManager.MdiActiveDocument;
        Editor ed = doc.Editor;
        Database db = doc.Database;
        bool hid = false;

        SelectionFilter filter = new SelectionFilter(new TypedValue[]
                        {new TypedValue((int)DxfCode.Start,"HATCH"),
                            new TypedValue((int)DxfCode.LayerName,"BRAVOTRALayout")});

        PromptSelectionResult result = ed.SelectAll(filter);
        // SelectAll fails when no hatch matches the type and layer filter, and the command then
        // ends before any transaction starts.
        if (result.Status != PromptStatus.OK)
            return;

        using (Transaction tr = db.TransactionManager.StartOpenCloseTransaction())
        {
            foreach (ObjectId id in result.Value.GetObjectIds())
            {
                if (tr.GetObject(id, OpenMode.ForWrite) is Entity hatch)
                {
                    if (hatch.Visible == true)
                    {
                        hatch.Visible = false;
                        hid = true;
                    }
                }
            }
            if (!hid)
            {
                foreach (ObjectId id in result.Value.GetObjectIds())
                {
                    if (tr.GetObject(id, OpenMode.ForWrite) is Entity hatch)
                    {
                        hatch.Visible = true;
                    }
                }
            }

            tr.Commit();
        }
    }
    [CommandMethod("NAC")]
    public void FincActualCoverage()
    {
        try{NorbeDor.Initialize.INITIALIZE(PelnoFen.Enums.AppsNames.BRAVOTRACoverageVisualizer);}
        catch {return;}
        //Initializer
        NSVLibUtils.LayerUtils _layerUtils = new NSVLibUtils.LayerUtils();
        var doc = AcAp.DocumentManager.MdiActiveDocument;
        var db = doc.Database;
        var ed = doc.Editor;

        // The view is captured before the dialog, so the finally block has points to zoom back to
        // even when the dialog is cancelled.
        Point3dCollection screenCenter = Zoom.GetScreenCoordinate(doc);


        using (DebugDisposable.DisposeQueue disposeQueue = new DebugDisposable.DisposeQueue())
        {
            disposeQueue.PurgeThreshold = 5000;
            using (var tr = db.TransactionManager.StartTransaction())
            {
                // Read before the try, so the finally block can always put LWDISPLAY back, even if
                // the dialog is cancelled or drawing throws.
                var lwDisplay = AcAp.GetSystemVariable("LWDISPLAY");
                try
                {
                    var input = new InputForm();

                    input.ShowDialog();
                    // Returning here still runs the finally block, which restores state and
                    // commits the transaction.
                    if (!input.Ok)
                        return;

                    // Captured again once the dialog closes, so the view restored at the end is
                    // the one in effect when drawing starts.
                    screenCenter = Zoom.GetScreenCoordinate(doc);



                    if (InputData.UseLineWeight)
                    {
                        AcAp.SetSystemVariable("LWDISPLAY", 1);
                        LayerUtils.ChangeLineWeight("BRAVOTRAWall", InputData.LineWeight);
                    }

                    var sprinklers = SprinklerFactory.SelectOnScreen();

                    // A null or empty selection ends the command before any layer is turned off.
                    if (sprinklers == null || sprinklers.Count == 0)
                        { return; }

                    else
                    {
                        // Other layers stay off while results are drawn; ResetToDefault in the
                        // finally block is the matching restore.
                        _layerUtils.OffAllLayersExcetpWall();
                        foreach (var sprinkler in sprinklers)
                        {
                            sprinkler.ShowResultOnScreen();
                        }
                    }



                    // Covered is always toggled, and the other three only when their options are
                    // set; these strings match the keywords offered by ToggleACA.
                    Toggler.Toggle("Covered");
                    if (InputData.ShowActulaSprinklerShare)
                    {
                        Toggler.Toggle("Sprinkler");
                    }
                    if (InputData.ShowBoundingBox)
                    {
                        Toggler.Toggle("Bounding");
                    }
                    if (InputData.ShowSxL)
                    {
                        Toggler.Toggle("Info");
                    }
                }
                catch (System.Exception e)
                {
                    // Errors are written to the command line rather than rethrown, and the finally
                    // block still runs afterwards.
                    ed.WriteMessage("Error occured: " + e.Message);
                    return;
                }
                finally
                {
                    // Restores the system variable, layer state and view, regenerates, and then
                    // commits. Everything drawn inside the transaction is therefore kept on every
                    // path out of the try, errors included.
                    AcAp.SetSystemVariable("LWDISPLAY", lwDisplay);
                    _layerUtils.ResetToDefault();
                    Zoom.ZoomWin(screenCenter[0], screenCenter[1]);
                    ed.Regen();
                    ed.UpdateScreen();
                    tr.Commit();
                }
            }
        }
    }

    [CommandMethod("ToggleACA")]
    public void ChangeSetting()
    {
        try{NorbeDor.Initialize.INITIALIZE(PelnoFen.Enums.AppsNames.BRAVOTRACoverageVisualizer);}
        catch {return;}
        // Get the current document and database to work with the drawing
        Document doc = AcAp.DocumentManager.MdiActiveDocument;
        Database db = doc.Database;
        Editor ed = doc.Editor;

        // Set the toggle keyword to control the visibility of bounding boxes, sprinkler share, coverage area, and size
        PromptKeywordOptions pko = new PromptKeywordOptions("\nToggle what?");
        pko.Keywords.Add("Bounding", "Bounding", "Bounding box");
        pko.Keywords.Add("Sprinkler", "Sprinkler", "Sprinkler share");
        pko.Keywords.Add("Covered", "Covered", "Covered area");
        pko.Keywords.Add("Info");

        // Get user input for the toggle keyword
        PromptResult pr = ed.GetKeywords(pko);
        // Escape or any other non-OK status ends the command. Otherwise StringResult holds the
        // chosen keyword's global name, which goes straight to Toggler inside a committed
        // transaction.
        if (pr.Status != PromptStatus.OK)
        {
            return;
        }
        using (Transaction tr = db.TransactionManager.StartTransaction())
        {
            Toggler.Toggle(pr.StringResult);
            tr.Commit();
        }
    }
}
