// Stand-in for AutoCAD's Autodesk.AutoCAD.BoundaryRepresentation: the boundary representation of an area
// entity (a region), asked where a point lies; the area is the entity's NetTopologySuite shape.
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using NtsPoint = NetTopologySuite.Geometries.Point;

namespace Autodesk.AutoCAD.BoundaryRepresentation;

public enum PointContainment { Inside = 0, Outside = 1, OnBoundary = 2 }

public abstract class BrepEntity : IDisposable
{
    public virtual void Dispose() { }
}
public class Face : BrepEntity { }
public class Edge : BrepEntity { }

public class Brep : BrepEntity
{
    /// <summary>The modeler's point tolerance: a point this near the boundary lies on it.</summary>
    private const double Resabs = 1e-6;
    private readonly NetTopologySuite.Geometries.Geometry area;
    public Brep(Entity entity) { area = Shapes.Of(entity) ?? throw new Runtime.Exception(Runtime.ErrorStatus.InvalidInput); }
    /// <summary>The face a point lies in, the edge it lies on, or null outside (XY plane).</summary>
    public BrepEntity GetPointContainment(Point3d point, out PointContainment containment)
    {
        var p = new NtsPoint(point.X, point.Y);
        containment = area.IsEmpty ? PointContainment.Outside : area.Boundary.Distance(p) <= Resabs ? PointContainment.OnBoundary : area.Contains(p) ? PointContainment.Inside : PointContainment.Outside;
        return containment switch { PointContainment.Inside => new Face(), PointContainment.OnBoundary => new Edge(), _ => null };
    }
}
