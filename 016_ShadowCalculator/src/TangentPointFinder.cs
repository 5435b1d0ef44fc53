/*
 * Finds the polyline vertices that a ray from a reference point meets in exactly one intersection
 * point. One thread is started per vertex, and each thread tests its own polyline clone. Accepted
 * vertices collect in a shared concurrent bag. All threads are joined before the clones are
 * disposed and the bag is copied to a list.
 */
using System.Collections.Generic;
using System.Threading;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace ShadowCalculator;

internal class TangentPointFinder
{
    private readonly Polyline Polyline;

    public TangentPointFinder(Polyline polyline)
    {
        Polyline = polyline;
    }

    public List<Point3d> FindTangents(Point3d referencePoint)
    {
        List<Thread> threads = [];
        List<Polyline> clones = [];
        // Lets threads add concurrently; the returned order follows the bag, not the vertex order.
        var checkResult = new System.Collections.Concurrent.ConcurrentBag<Point3d>();
        for (int i = 0; i < Polyline.NumberOfVertices; i++)
        {
            Point3d vertice = Polyline.GetPoint3dAt(i);
            Point3d refPointClone = ClonePoint(referencePoint);
            Point3d currentVertexClone = ClonePoint(vertice);
            // Each thread gets its own clone, so no two threads call IntersectWith on one object.
            Polyline polylineClone = Polyline.Clone() as Polyline;
            clones.Add(polylineClone);
            Thread thread = new(() =>
            {
                if (IsTangent(refPointClone, currentVertexClone, polylineClone) is not null)
                {
                    checkResult.Add(currentVertexClone);
                }
            });
            threads.Add(thread);
            thread.Start();
        }        
        // Joining first ensures no thread still uses a clone when it is disposed.
        foreach (var thread in threads)
        {
            thread.Join();
        }
        foreach (var clone in clones)
        {
            clone?.Dispose();
        }
        return new List<Point3d>(checkResult);
    }

    private Point3d ClonePoint(Point3d pt1)
    {
        return new Point3d(pt1.X, pt1.Y, pt1.Z);
    }

    public Point3d? IsTangent(Point3d referencePoint, Point3d pt, Polyline pl)
    {
        using Ray ray = new()
        {
            BasePoint = referencePoint,
            UnitDir = referencePoint.GetVectorTo(pt)
        };
        Point3dCollection col = new();
        pl.IntersectWith(ray, Intersect.OnBothOperands, col, 0, 0);
        // Exactly one intersection point accepts the vertex; zero, or two or more, returns null.
        if (col.Count == 1)
        {
            return pt;
        }
        return null;
    }
}
