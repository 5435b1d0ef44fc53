using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Geometry;

namespace NSVLibUtils;

public static class ScreenSizeUtils
{
    /// <summary>The corners of the drawing area that the document's current view shows: lower left, then upper right.</summary>
    public static Point3dCollection GetScreenCoordinate(Document doc)
    {
        var view = doc.Editor.GetCurrentView();
        var center = view.Target + new Vector3d(view.CenterPoint.X, view.CenterPoint.Y, 0);
        var half = new Vector3d(view.Width / 2, view.Height / 2, 0);
        return new Point3dCollection([center - half, center + half]);
    }
}
