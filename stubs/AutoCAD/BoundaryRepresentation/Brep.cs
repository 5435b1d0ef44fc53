// Stand-in for AutoCAD's Autodesk.AutoCAD.BoundaryRepresentation: the boundary representation of an area
// entity (a region), asked where a point lies; the area is the entity's NetTopologySuite shape.
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using NtsPoint = NetTopologySuite.Geometries.Point;

namespace Autodesk.AutoCAD.BoundaryRepresentation;

public enum PointContainment { Inside = 0, Outside = 1, OnBoundary = 2 }

public enum LoopType { LoopUnclassified = 0, LoopExterior = 1, LoopInterior = 2, LoopWinding = 3 }

public abstract class BrepEntity : IDisposable
{
    public virtual void Dispose() { }
}
/// <summary>A face of the area: one polygon, its outer ring then its holes as loops.</summary>
public class Face : BrepEntity
{
    internal NetTopologySuite.Geometries.Polygon Polygon;
    public IEnumerable<BoundaryLoop> Loops =>
        Polygon == null ? [] : Polygon.InteriorRings.Select(r => new BoundaryLoop(r, LoopType.LoopInterior)).Prepend(new BoundaryLoop(Polygon.ExteriorRing, LoopType.LoopExterior));
}
public class BoundaryLoop : BrepEntity
{
    private readonly NetTopologySuite.Geometries.LineString ring;
    internal BoundaryLoop(NetTopologySuite.Geometries.LineString ring, LoopType type) { this.ring = ring; LoopType = type; }
    public LoopType LoopType { get; }
    public IEnumerable<Edge> Edges => ring.Coordinates.Zip(ring.Coordinates.Skip(1), (a, b) => new Edge { Curve = new ExternalCurve3d(new LineSegment3d(new Point3d(a.X, a.Y, 0), new Point3d(b.X, b.Y, 0))) });
}
public class Edge : BrepEntity
{
    public Curve3d Curve { get; internal set; }
}
public class Shell : BrepEntity
{
    internal IEnumerable<Face> FacesOf;
    public IEnumerable<Face> Faces => FacesOf;
}
public class Complex : BrepEntity
{
    internal Shell Shell;
    public IEnumerable<Shell> Shells => [Shell];
}

public class Brep : BrepEntity
{
    /// <summary>The modeler's point tolerance: a point this near the boundary lies on it.</summary>
    private const double Resabs = 1e-6;
    private readonly NetTopologySuite.Geometries.Geometry area;
    public IEnumerable<Complex> Complexes =>
        [new Complex { Shell = new Shell { FacesOf = Enumerable.Range(0, area.NumGeometries).Select(area.GetGeometryN).OfType<NetTopologySuite.Geometries.Polygon>().Select(p => new Face { Polygon = p }).ToList() } }];
    public IEnumerable<Face> Faces => Complexes.SelectMany(c => c.Shells).SelectMany(s => s.Faces);
    public IEnumerable<Edge> Edges => Faces.SelectMany(f => f.Loops).SelectMany(l => l.Edges);
    public Brep(Entity entity) { area = Shapes.Of(entity) ?? throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput); }
    /// <summary>The face a point lies in, the edge it lies on, or null outside (XY plane).</summary>
    public BrepEntity GetPointContainment(Point3d point, out PointContainment containment)
    {
        var p = new NtsPoint(point.X, point.Y);
        containment = area.IsEmpty ? PointContainment.Outside : area.Boundary.Distance(p) <= Resabs ? PointContainment.OnBoundary : area.Contains(p) ? PointContainment.Inside : PointContainment.Outside;
        return containment switch { PointContainment.Inside => new Face(), PointContainment.OnBoundary => new Edge(), _ => null };
    }
}
