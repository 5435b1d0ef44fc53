/*
 * Geometry helpers for AutoCAD entities: an endpoint test for lines, the extents of a block
 * reference's visible geometry, and a thin closed rectangle around a line, returned as a Region,
 * for tolerant hit testing.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

using Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using AcSelect = Autodesk.AutoCAD.EditorInput.SelectionFilter;
using ApplicationServices = Autodesk.AutoCAD.ApplicationServices;
using DatabaseServices = Autodesk.AutoCAD.DatabaseServices;
using EditorInput = Autodesk.AutoCAD.EditorInput;
using Geometry = Autodesk.AutoCAD.Geometry;
using Gile.AutoCAD.R20.Geometry;
using NSVLibUtils;

namespace PipeApp
{
  public static class LocalUtils
  {
    /// <summary>
    /// True when pt matches either end of the line within 0.0001 per PointUtils.IsTheSamePoint;
    /// points elsewhere on the line return false.
    /// </summary>
    public static bool IsOnEnd(Point3d pt, Line ln)
    {
      if (PointUtils.IsTheSamePoint(pt, ln.EndPoint, 0.0001) || (PointUtils.IsTheSamePoint(pt, ln.StartPoint, 0.0001))) return true;
      return false;
    }
    public static Extents3d GetGeometricExtents(BlockReference br)
    {
      // Starts empty (inverted: a default Extents3d is the box at the origin, which would stay in it)
      // and grows only from visible entities with bounds, so a block with none of these returns it empty.
      Extents3d extents = new(new Point3d(double.MaxValue, double.MaxValue, double.MaxValue), new Point3d(double.MinValue, double.MinValue, double.MinValue));
      Database db = Acad.DocumentManager.MdiActiveDocument.Database;
      using (DBObjectCollection objColl = new DBObjectCollection())
      {
        // Explode yields new entities that are not in the database, placed as the reference shows
        // them. The loop disposes each one after reading its bounds.
        br.Explode(objColl);
        foreach (Entity ent in objColl)
        {
          if (ent.Visible) if (ent.Bounds is not null) extents.AddExtents(ent.Bounds.Value); //gets the actual geometric extents
          ent.Dispose();
        }
      }
      return extents;
    }
    /// <summary>
    /// Offsets both ends by tolerance along the line's unit perpendicular, giving a rectangle
    /// 2×tolerance wide in the XY plane; Z is dropped by Convert2d. For the line (0,0)-(10,0) with
    /// tolerance 0.01, the perpendicular is (0,1)×0.01, so the corners are (0,0.01), (10,0.01),
    /// (10,-0.01) and (0,-0.01).
    /// </summary>
    internal static Region CreateLineTolerantRegion(Line line, double tolerance = 0.01)
    {
      Point2d Start = line.StartPoint.Convert2d();
      Point2d End = line.EndPoint.Convert2d();

      Vector2d vec = End - Start;
      Vector2d normal = new Vector2d(-vec.Y, vec.X).GetNormal() * tolerance;

      Point2d p1 = Start + normal;
      Point2d p2 = End + normal;
      Point2d p3 = End - normal;
      Point2d p4 = Start - normal;
      Polyline PL = new Polyline();
      PL.AddVertexAt(0, p1, 0, 0, 0);
      PL.AddVertexAt(1, p2, 0, 0, 0);
      PL.AddVertexAt(2, p3, 0, 0, 0);
      PL.AddVertexAt(3, p4, 0, 0, 0);
      PL.Closed = true;
      Region retVal = NSVLibUtils.Bahrani.Utilities.ToRegion(PL);
      // The polyline was never added to a database, so it is disposed here once the region exists;
      // the caller owns the returned region.
      PL.Dispose();
      return retVal;
    }
  }
}
