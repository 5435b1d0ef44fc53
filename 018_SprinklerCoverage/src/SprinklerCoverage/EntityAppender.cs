/*
 * Writes a sprinkler's result entities into the drawing and, when requested, merges its coverage
 * with the coverage hatches inside the same wall outline. Append draws the info text, bounding box
 * and share area. It then either keeps the sprinkler's covered hatch or replaces the selected
 * hatches with one hatch built from their united regions. Finally it sends the share and coverage
 * entities to the bottom of the draw order. FindPolylineWall supplies the wall outline used as the
 * selection polygon, and both methods rely on a top transaction already being open.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.ApplicationServices;
using System;
using Autodesk.AutoCAD.EditorInput;
using Gile.AutoCAD.R20.Geometry;
using NSVLibUtils;
using NSVLibUtils.Welmebex;
using System.Windows.Forms;
using PelnoFen;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;

namespace SprinklerCoverage;

public class EntityAppender
{
    /// <summary>
    /// Captured when the instance is created. FindPolylineWall uses this document's editor and
    /// database, while Append looks up the document from _db.
    /// </summary>
    Document _doc = Application.DocumentManager.MdiActiveDocument;
    private Database _db;

    public EntityAppender(Database db)
    {
        _db = db;
    }
    /// <summary>
    /// Appends all entities of PendentSprinkler into document database
    /// </summary>
    public void Append(Sprinkler.PendentSprinkler sprinkler)
    {
        try
        {
            // Uses TopTransaction rather than starting a new one, so Append must run inside a
            // caller's transaction; objects opened here are committed or aborted with it.
            var tr = _db
            .TransactionManager.TopTransaction;
            var ed = Application.DocumentManager
                .GetDocument(_db).Editor;


            // Info and the bounding box are drawn, but their ids are not kept, so they stay above
            // the entities moved to the bottom later.
            _db.DrawObjects(new Entity[] { sprinkler.Info });


            _db.DrawObjects(new Entity[] { sprinkler.BoundingBox });

            // ids starts with the share area and collects every entity that should be pushed
            // beneath the others.
            var ids = _db.DrawObjects(new Entity[] { sprinkler.ActualAreaToCover });

            if (sprinkler.CoveredRegion != default)
            {
                _db.DrawObjects(new Entity[] { sprinkler.CoveredHatch });
                if (InputData.MergeHatches)
                {
                    // Holds the vertices of the wall outline that contains the sprinkler. An empty
                    // result skips merging, and the hatch just drawn then stays out of ids.
                    Point3dCollection pointS = FindPolylineWall(sprinkler.Position);

                    if (pointS.Count > 0)
                    {
                        // Limits the crossing selection to hatches on BRAVOTRALayout with colour
                        // index 150 that touch the wall outline.
                        SelectionFilter filter = new SelectionFilter(new TypedValue[] {
                                                    new TypedValue((int)DxfCode.Start,"HATCH"),
                                                    new TypedValue((int)DxfCode.LayerName,"BRAVOTRALayout"),
                                                    new TypedValue((int)DxfCode.ColorIndex, 150) });
                        PromptSelectionResult result = ed.SelectCrossingPolygon(pointS, filter);
                        if (result.Status == PromptStatus.OK)
                        {
                            // Starts empty and accumulates the union of every selected hatch's
                            // boundary regions.
                            Region selectedHatchsumAsRegion = new Region();
                            foreach (ObjectId id in result.Value.GetObjectIds())
                            {
                                if ((tr.GetObject(id, OpenMode.ForRead) as Hatch) is Hatch h)
                                {

                                    // The boundary curves are temporary and are disposed once
                                    // their regions exist. Clones of those regions are united, so
                                    // the originals from CreateFromCurves are left untouched.
                                    var curves = HatchExtension.GetBoundary(h);
                                    var curColl = new DBObjectCollection();


                                    foreach (var c in curves)
                                    {
                                        curColl.Add(c);
                                    }

                                    var regions = Region.CreateFromCurves(curColl);

                                    foreach (Region r in regions)
                                    {
                                        selectedHatchsumAsRegion.BooleanOperation(BooleanOperationType.BoolUnite,
                                            r.Clone() as Region);
                                    }

                                    foreach (var c in curves)
                                    {
                                        c.Dispose();
                                    }
                                }
                            }
                            // Adds the collected coverage to the sprinkler's own covered region.
                            // The selected hatches are then erased and replaced by a single hatch
                            // of the combined region on the layout layer.
                            sprinkler.CoveredRegion.BooleanOperation(BooleanOperationType.BoolUnite,
                                selectedHatchsumAsRegion);

                            foreach (ObjectId id in result.Value.GetObjectIds())
                            {
                                if ((tr.GetObject(id, OpenMode.ForWrite) as Hatch) is Hatch h1)
                                {
                                    h1.Erase();
                                }
                            }


                            Hatch hatchOfCoveredRegion = sprinkler.CoveredRegion.ToHatch(150, 60);
                            hatchOfCoveredRegion.Layer = PelnoFen.Enums.BRAVOTRALayers.BRAVOTRALayout.ToString();
                            ids.Add(_db.DrawObjects(new Entity[] { hatchOfCoveredRegion })[0]);
                        }
                    }
                }
                else
                {
                    ids.Add(sprinkler.CoveredHatch.ObjectId);

                }

            }
            if (ids.Count > 0)
            {
                try
                {
                    var ms = (BlockTableRecord)tr.GetObject(_db.CurrentSpaceId, OpenMode.ForWrite);
                    var dro = (DrawOrderTable)tr.GetObject(ms.DrawOrderTableId, OpenMode.ForWrite);
                    // MoveToBottom on the current space's draw order table puts the share area and
                    // the coverage hatches beneath the other entities there.
                    dro.MoveToBottom(ids);
                }
                catch (Exception ex)
                {
                    MessageBox.Show("Exception in draw order table " + ex.Message);
                    throw ex;
                }
            }

        }
        catch (Exception ex)
        {
            // Any failure is shown in a message box and then rethrown, so the caller still sees
            // the error.
            MessageBox.Show("Exception in entity appender " + ex.Message + ex.InnerException?.Message);
            throw ex;
        }
    }

    /// <summary>
    /// Selects the lightweight polylines on the wall layer and appends the vertices of each one
    /// that contains position. If several contain it, their vertices are joined into one
    /// collection; if none does, the collection is empty.
    /// </summary>
    private Point3dCollection FindPolylineWall(Point3d position)
    {

        SelectionFilter filter = new SelectionFilter(new TypedValue[] {
                                                    new TypedValue((int)DxfCode.Start,"LWPOLYLINE"),
                                                    new TypedValue((int)DxfCode.LayerName, Enums.BRAVOTRALayers.BRAVOTRAWall.ToString()) });

        PromptSelectionResult result = _doc.Editor.SelectAll(filter);
        Point3dCollection a = new Point3dCollection();
        if (result.Status == PromptStatus.OK)
        {
            Transaction tr = _doc.Database.TransactionManager.TopTransaction;
            foreach (var id in result.Value.GetObjectIds())
            {

                if (tr.GetObject(id, OpenMode.ForWrite) as Polyline is Polyline poly)
                {

                    if (poly.IsPointInside(position))
                    {
                        for (int i = 0; i < poly.NumberOfVertices; i++)
                        {
                            a.Add(poly.GetPoint3dAt(i));
                        }

                    }
                }
            }
        }
        return a;
    }

}
