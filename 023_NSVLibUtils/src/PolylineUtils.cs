using Autodesk.AutoCAD.DatabaseServices;

namespace NSVLibUtils;

public static class PolylineUtils
{
    /// <summary>
    /// A copy of the polyline without its zero-length segments: each vertex that repeats the one
    /// before it is dropped.
    /// </summary>
    public static Polyline RemoveLoopsFromPolyline(this Polyline polyline)
    {
        var result = (Polyline)polyline.Clone();
        for (int i = result.NumberOfVertices - 1; i > 0; i--)
        {
            if (result.GetPoint3dAt(i).DistanceTo(result.GetPoint3dAt(i - 1)) > Check.PointTolerance) continue;
            // The vertex before takes over the segment that left the removed one.
            result.SetBulgeAt(i - 1, result.GetBulgeAt(i));
            result.RemoveVertexAt(i);
        }
        return result;
    }
}
