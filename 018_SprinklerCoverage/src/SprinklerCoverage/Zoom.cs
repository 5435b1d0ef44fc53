/*
 * Moves and sizes the active document's view. ZoomExtents fits either the whole drawing or one
 * entity's bounding box, passing the box corners to ZoomWin, which centers a view between them.
 * GetScreenCoordinate turns the current view size and center into two corner points. ZoomOut
 * enlarges the current view.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;

namespace SprinklerCoverage;

public class Zoom
{
    public static void ZoomWin(Point3d min, Point3d max)
    {
        var clickl = new Point2d(min.X, min.Y);
        var clickr = new Point2d(max.X, max.Y);
        var view = new ViewTableRecord();
        // Only X and Y are used. For corners (0,0) and (40,20), the center is (20,10), the width
        // 40 and the height 20.
        view.CenterPoint = clickl + (clickr - clickl) / 2.0;
        view.Height = clickr.Y - clickl.Y;
        view.Width = clickr.X - clickl.X;
        Document dwg = Application.DocumentManager.MdiActiveDocument;
        Editor ed = dwg.Editor;
        ed.SetCurrentView(view);
    }

    public static void ZoomExtents(Entity? ent = null)
    {
        // With no entity, the application's COM ZoomExtents is called through dynamic binding.
        if (ent == null) ((dynamic)Autodesk.AutoCAD.ApplicationServices.Application.AcadApplication).ZoomExtents();
        else
        {
            Extents3d ext = ent.GeometricExtents;
            Point3d min = ext.MinPoint;
            Point3d max = ext.MaxPoint;
            ZoomWin(min, max);
        }
    }

    public static Autodesk.AutoCAD.Geometry.Point2d GetCurrentViewSize()
    {
        double height = (double)Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("VIEWSIZE");
        Autodesk.AutoCAD.Geometry.Point2d ss =
            (Autodesk.AutoCAD.Geometry.Point2d)Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("SCREENSIZE");
        // VIEWSIZE gives the view height in drawing units and SCREENSIZE the viewport size in
        // pixels. For a height of 100 on a 1600 by 800 viewport, the width is 200.
        return new Autodesk.AutoCAD.Geometry.Point2d(height * (ss.X / ss.Y), height);
    }

    public static Point3dCollection GetScreenCoordinate(Document dwg)
    {
        var sizeView = GetCurrentViewSize();
        double width = sizeView.X;
        double height = sizeView.Y;
        // VIEWCTR is stored in UCS coordinates, so it is transformed by the current UCS matrix
        // into world coordinates before the corners are built.
        Point3d p = ((Point3d)Autodesk.AutoCAD.ApplicationServices.Core.Application.GetSystemVariable("VIEWCTR")).TransformBy(dwg.Editor.CurrentUserCoordinateSystem);
        Autodesk.AutoCAD.Geometry.Point3d ll = new Autodesk.AutoCAD.Geometry.Point3d(p.X - (width / 2.0), p.Y - (height / 2.0), 0.0);
        Autodesk.AutoCAD.Geometry.Point3d ur = new Autodesk.AutoCAD.Geometry.Point3d(p.X + (width / 2.0), p.Y + (height / 2.0), 0.0);
        Autodesk.AutoCAD.Geometry.Point3dCollection r = new Autodesk.AutoCAD.Geometry.Point3dCollection();
        r.Add(ll);
        r.Add(ur);
        return r;
    }

    public static void ZoomOut()
    {
        Document dwg = Application.DocumentManager.MdiActiveDocument;
        Editor ed = dwg.Editor;
        // Height and width are both multiplied by 10 with the center unchanged, so ten times as
        // much of the drawing shows in each direction.
        using (Transaction tr = dwg.TransactionManager.StartTransaction())
        {
            // Get the current view 
            ViewTableRecord view = ed.GetCurrentView();

            // Make modifications to View to 10 times larger 
            view.Height *= 10.0;
            view.Width *= 10.0;

            // Update the view 
            ed.SetCurrentView(view);

            // Commit any changes 
            tr.Commit();
        }
    }
}
