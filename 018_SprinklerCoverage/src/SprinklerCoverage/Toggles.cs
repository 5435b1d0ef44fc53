/*
 * Flips the visibility of groups of result entities that carry the registered application name
 * "FindACA" in their extended data. Each IToggle class selects its group across the whole drawing
 * when it is constructed. The filter uses entity type and layer, and for three of the classes also
 * an extended-data type tag. ToggleOnScreen then inverts Visible on each entity found. Toggler
 * picks the class from a string key.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using PelnoFen.Enums;

namespace SprinklerCoverage;

#region Info related to Model shadow, Info ShowBox

public interface IToggle
{
    public void ToggleOnScreen();
}

class ToggleInfo : IToggle
{
    ObjectIdCollection _toggleObjects = new ObjectIdCollection();
    Editor _ed = Application.DocumentManager.MdiActiveDocument.Editor;
    /// <summary>
    /// The top transaction is captured when the object is created. Construction must therefore
    /// happen inside an open transaction, ToggleOnScreen must run before that transaction ends, and
    /// the caller's commit makes the change stick.
    /// </summary>
    Transaction _tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction;

    public ToggleInfo()
    {
        var filter = new SelectionFilter(new TypedValue[]{
                new TypedValue((int)DxfCode.Start, "MTEXT"),
                new TypedValue(1001, "FindACA"),
                new TypedValue((int)DxfCode.LayerName, BRAVOTRALayers.BRAVOTRALayout.ToString()) });

        // SelectAll is not limited to the current view. With no match the status is not OK and the
        // collection stays empty, so toggling does nothing.
        PromptSelectionResult result = _ed.SelectAll(filter);
        if (result.Status == Autodesk.AutoCAD.EditorInput.PromptStatus.OK)
            _toggleObjects = new ObjectIdCollection(result.Value.GetObjectIds());
    }

    public void ToggleOnScreen()
    {
        foreach (ObjectId id in _toggleObjects)
        {
            Entity ent = _tr.GetObject(id, OpenMode.ForWrite) as Entity;
            // Each entity is flipped on its own, so a group with mixed visibility stays mixed,
            // with every state inverted.
            ent.Visible = !ent.Visible;
        }
    }
}

class ToggleSprinklerShare : IToggle
{
    ObjectIdCollection _toggleObjects = new ObjectIdCollection();
    Editor _ed = Application.DocumentManager.MdiActiveDocument.Editor;
    Transaction _tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction;

    public ToggleSprinklerShare()
    {

        // Code 1000 matches a string in the extended data, which keeps this hatch group apart from
        // the covered hatches that ToggleCoveredHatch picks on the same layer.
        var filter = new SelectionFilter(new TypedValue[]{ 
                new TypedValue((int)DxfCode.Start, "HATCH"),
                new TypedValue(1001, "FindACA"),
                new TypedValue(1000,"type:ActualArea"),
                new TypedValue((int)DxfCode.LayerName, BRAVOTRALayers.BRAVOTRAResults.ToString()) });

        PromptSelectionResult result = _ed.SelectAll(filter);
        if (result.Status == Autodesk.AutoCAD.EditorInput.PromptStatus.OK)
            _toggleObjects = new ObjectIdCollection(result.Value.GetObjectIds());
    }

    public void ToggleOnScreen()
    {
        foreach (ObjectId id in _toggleObjects)
        {
            Entity ent = _tr.GetObject(id, OpenMode.ForWrite) as Entity;
            ent.Visible = !ent.Visible;
        }
    }
}

class ToggleBoundingBox : IToggle
{
    ObjectIdCollection _toggleObjects = new ObjectIdCollection();
    Editor _ed = Application.DocumentManager.MdiActiveDocument.Editor;
    Transaction _tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction;

    public ToggleBoundingBox()
    {
        var filter = new SelectionFilter(new TypedValue[]{
                new TypedValue((int)DxfCode.Start,"LWPOLYLINE"),
                new TypedValue(1000, "type:BBox"),
                new TypedValue(1001, "FindACA"),
                new TypedValue((int)DxfCode.LayerName, BRAVOTRALayers.BRAVOTRAResults.ToString()) });

        PromptSelectionResult result = _ed.SelectAll(filter);
        if (result.Status == Autodesk.AutoCAD.EditorInput.PromptStatus.OK)
            _toggleObjects = new ObjectIdCollection(result.Value.GetObjectIds());
    }

    public void ToggleOnScreen()
    {
        foreach (ObjectId id in _toggleObjects)
        {
            Entity ent = _tr.GetObject(id, OpenMode.ForWrite) as Entity;
            ent.Visible = !ent.Visible;
        }
    }
}

class ToggleCoveredHatch : IToggle
{
    ObjectIdCollection _toggleObjects = new ObjectIdCollection();
    Editor _ed = Application.DocumentManager.MdiActiveDocument.Editor;
    Transaction _tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.TopTransaction;

    public ToggleCoveredHatch()
    {
        // Differs from ToggleSprinklerShare only in the type tag, so the two hatch groups toggle
        // independently.
        var filter = new SelectionFilter(new TypedValue[]{
                new TypedValue((int)DxfCode.Start, "HATCH"),
                new TypedValue(1000, "type:CoveredHatch"),
                new TypedValue(1001, "FindACA"),
                new TypedValue((int)DxfCode.LayerName, BRAVOTRALayers.BRAVOTRAResults.ToString()) });

        PromptSelectionResult result = _ed.SelectAll(filter);
        if (result.Status == Autodesk.AutoCAD.EditorInput.PromptStatus.OK)
            _toggleObjects = new ObjectIdCollection(result.Value.GetObjectIds());
    }

    public void ToggleOnScreen()
    {
        foreach (ObjectId id in _toggleObjects)
        {
            Entity ent = _tr.GetObject(id, OpenMode.ForWrite) as Entity;
            ent.Visible = !ent.Visible;
        }
    }

}
#endregion

class Toggler
{
    /// <summary>
    /// A new toggle is built on each call, so the group is selected again each time and newly
    /// created results are included. Keys are compared exactly, case included, and the result is
    /// used on the last line without a null check.
    /// </summary>
    public static void Toggle(string resutl)
    {
        IToggle? toggle = null;
        if (resutl == "Info") { toggle = new ToggleInfo(); }
        else if (resutl == "Sprinkler") { toggle = new ToggleSprinklerShare(); }
        else if (resutl == "Bounding") { toggle = new ToggleBoundingBox(); }
        else if (resutl == "Covered") { toggle = new ToggleCoveredHatch(); }
        toggle!.ToggleOnScreen();
    }
}
