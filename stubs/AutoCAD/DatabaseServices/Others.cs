// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices: dimensions, leaders, solids, faces, viewports,
// and the intersection and copy work shared by the entities.
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.DatabaseServices;

public abstract class Dimension : Entity
{
    public ObjectId DimensionStyle { get; set; }
    public string DimensionStyleName => DimensionStyle.Target is DimStyleTableRecord s ? s.Name : "Standard";
    public string DimensionText { get; set; } = "";
    public abstract double Measurement { get; }
    public Point3d TextPosition { get; set; }
    public bool UsingDefaultTextPosition { get; set; } = true;
    public double TextRotation { get; set; }
    public double Elevation { get; set; }
    public Vector3d Normal { get; set; } = Vector3d.ZAxis;
    public ObjectId TextStyleId { get; set; }
    public AttachmentPoint TextAttachment { get; set; } = AttachmentPoint.MiddleCenter;
    public double Dimscale { get; set; } = 1;
    public double Dimtxt { get; set; } = 2.5;
    public double Dimasz { get; set; } = 2.5;
    public double Dimexe { get; set; } = 1.25;
    public double Dimexo { get; set; } = 0.625;
    public double Dimgap { get; set; } = 0.625;
    public double Dimlfac { get; set; } = 1;
    public double Dimrnd { get; set; }
    public int Dimdec { get; set; } = 2;
    public int Dimtad { get; set; } = 1;
    public int Dimzin { get; set; }
    public int Dimlunit { get; set; } = 2;
    public int Dimtmove { get; set; }
    public bool Dimtih { get; set; }
    public bool Dimtoh { get; set; }
    public bool Dimse1 { get; set; }
    public bool Dimse2 { get; set; }
    public bool Dimsd1 { get; set; }
    public bool Dimsd2 { get; set; }
    public string Dimpost { get; set; } = "";
    public string Suffix { get; set; } = "";
    public string Prefix { get; set; } = "";
    public ObjectId Dimblk { get; set; }
    public ObjectId Dimblk1 { get; set; }
    public ObjectId Dimblk2 { get; set; }
    public bool Dimsah { get; set; }
    public Colors.Color Dimclrd { get; set; } = Colors.Color.FromColorIndex(Colors.ColorMethod.ByBlock, 0);
    public Colors.Color Dimclre { get; set; } = Colors.Color.FromColorIndex(Colors.ColorMethod.ByBlock, 0);
    public Colors.Color Dimclrt { get; set; } = Colors.Color.FromColorIndex(Colors.ColorMethod.ByBlock, 0);
    public LineWeight Dimlwd { get; set; } = LineWeight.ByBlock;
    public LineWeight Dimlwe { get; set; } = LineWeight.ByBlock;
    public bool DynamicDimension { get; set; }
    public double TextLineSpacingFactor { get; set; } = 1;
    public void RecomputeDimensionBlock(bool forceUpdate) { }
    public void SetDimstyleData(DimStyleTableRecord style) { DimensionStyle = style.ObjectId; Dimtxt = style.Dimtxt; Dimasz = style.Dimasz; Dimscale = style.Dimscale; }
    /// <summary>The text the dimension shows: its override, or the measurement.</summary>
    internal string ShownText => DimensionText is "" or "<>" ? Math.Round(Measurement * Dimlfac, Dimdec).ToString(System.Globalization.CultureInfo.InvariantCulture) : DimensionText.Replace("<>", Math.Round(Measurement * Dimlfac, Dimdec).ToString(System.Globalization.CultureInfo.InvariantCulture));
}

public class AlignedDimension : Dimension
{
    public AlignedDimension() { }
    public AlignedDimension(Point3d xLine1Point, Point3d xLine2Point, Point3d dimLinePoint, string dimText, ObjectId dimStyle)
    { XLine1Point = xLine1Point; XLine2Point = xLine2Point; DimLinePoint = dimLinePoint; DimensionText = dimText ?? ""; DimensionStyle = dimStyle; }
    public Point3d XLine1Point { get; set; }
    public Point3d XLine2Point { get; set; }
    public Point3d DimLinePoint { get; set; }
    public double Oblique { get; set; }
    public override double Measurement => XLine1Point.DistanceTo(XLine2Point);
    internal override IEnumerable<Point3d> ExtentPoints()
    {
        var d = XLine2Point - XLine1Point; var n = d.Length == 0 ? Vector3d.YAxis : new Vector3d(-d.Y, d.X, 0).GetNormal();
        double off = (DimLinePoint - XLine1Point).DotProduct(n);
        return [XLine1Point, XLine2Point, XLine1Point + n * off, XLine2Point + n * off];
    }
    public override void TransformBy(Matrix3d m) { XLine1Point = m * XLine1Point; XLine2Point = m * XLine2Point; DimLinePoint = m * DimLinePoint; TextPosition = m * TextPosition; }
}

public class RotatedDimension : Dimension
{
    public RotatedDimension() { }
    public RotatedDimension(double rotation, Point3d xLine1Point, Point3d xLine2Point, Point3d dimLinePoint, string dimText, ObjectId dimStyle)
    { Rotation = rotation; XLine1Point = xLine1Point; XLine2Point = xLine2Point; DimLinePoint = dimLinePoint; DimensionText = dimText ?? ""; DimensionStyle = dimStyle; }
    public double Rotation { get; set; }
    public Point3d XLine1Point { get; set; }
    public Point3d XLine2Point { get; set; }
    public Point3d DimLinePoint { get; set; }
    public double Oblique { get; set; }
    public override double Measurement => Math.Abs((XLine2Point - XLine1Point).DotProduct(new Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0)));
    internal override IEnumerable<Point3d> ExtentPoints() => [XLine1Point, XLine2Point, DimLinePoint];
    public override void TransformBy(Matrix3d m) { XLine1Point = m * XLine1Point; XLine2Point = m * XLine2Point; DimLinePoint = m * DimLinePoint; TextPosition = m * TextPosition; }
}

public class OrdinateDimension : Dimension
{
    public Point3d Origin { get; set; }
    public Point3d DefiningPoint { get; set; }
    public Point3d LeaderEndPoint { get; set; }
    public bool UsingXAxis { get; set; } = true;
    public override double Measurement => Math.Abs(UsingXAxis ? DefiningPoint.X - Origin.X : DefiningPoint.Y - Origin.Y);
    internal override IEnumerable<Point3d> ExtentPoints() => [DefiningPoint, LeaderEndPoint];
    public override void TransformBy(Matrix3d m) { Origin = m * Origin; DefiningPoint = m * DefiningPoint; LeaderEndPoint = m * LeaderEndPoint; TextPosition = m * TextPosition; }
}

/// <summary>A multiline, kept as its vertices.</summary>
public class Mline : Entity
{
    private List<Point3d> vertices = [];
    public void AppendSegment(Point3d newVertex) => vertices.Add(newVertex);
    public Point3d VertexAt(int index) => vertices[index];
    internal override IEnumerable<Point3d> ExtentPoints() => vertices;
    public override void TransformBy(Matrix3d m) => vertices = vertices.Select(p => m * p).ToList();
    protected override void Deepen() { vertices = [.. vertices]; }
}

/// <summary>An attached picture, kept as its insertion point and size.</summary>
public class RasterImage : Entity
{
    public Point3d Position { get; set; }
    public double Width { get; set; } = 1;
    public double Height { get; set; } = 1;
    internal override IEnumerable<Point3d> ExtentPoints() => [Position, Position + new Vector3d(Width, Height, 0)];
    public override void TransformBy(Matrix3d m) => Position = m * Position;
}

public class Leader : Curve
{
    private List<Point3d> vertices = [];
    public int NumVertices => vertices.Count;
    public int AppendVertex(Point3d vertex) { vertices.Add(vertex); return vertices.Count - 1; }
    public Point3d VertexAt(int index) => vertices[index];
    public void SetVertexAt(int index, Point3d vertex) => vertices[index] = vertex;
    public bool HasArrowHead { get; set; } = true;
    public Colors.Color Dimclrd { get; set; } = Colors.Color.FromColorIndex(Colors.ColorMethod.ByBlock, 0);
    public ObjectId Annotation { get; set; }
    public ObjectId DimensionStyle { get; set; }
    internal override IList<Seg> Segs => vertices.Zip(vertices.Skip(1), (a, b) => (Seg)new LineSeg(a, b)).ToList();
    public override void TransformBy(Matrix3d m) => vertices = vertices.Select(p => m * p).ToList();
    protected override void Deepen() { vertices = [.. vertices]; }
}

public class MLeader : Entity
{
    private List<Point3d> points = [];
    public MText MText { get; set; }
    public ContentType ContentType { get; set; } = ContentType.MTextContent;
    public double ArrowSize { get; set; } = 2.5;
    public Colors.Color LeaderLineColor { get; set; } = Colors.Color.FromColorIndex(Colors.ColorMethod.ByBlock, 0);
    public Colors.Color BlockColor { get; set; } = Colors.Color.FromColorIndex(Colors.ColorMethod.ByBlock, 0);
    public Colors.Color TextColor { get; set; } = Colors.Color.FromColorIndex(Colors.ColorMethod.ByBlock, 0);
    public Point3d GetFirstVertex(int leaderLineIndex) => points.Count > 0 ? points[0] : throw new Runtime.Exception(ErrorStatus.InvalidIndex);
    public int AddLeader() => 0;
    public int AddLeaderLine(int leaderIndex) => 0;
    public void AddFirstVertex(int leaderLineIndex, Point3d point) => points.Insert(0, point);
    public void AddLastVertex(int leaderLineIndex, Point3d point) => points.Add(point);
    public int AddLeaderLine(Point3d point) { points.Add(point); return 0; }
    public Point3d TextLocation { get => MText?.Location ?? Point3d.Origin; set { if (MText != null) MText.Location = value; } }
    internal override IEnumerable<Point3d> ExtentPoints() => MText == null ? points : points.Concat(MText.ExtentPoints());
    public override void TransformBy(Matrix3d m) { points = points.Select(p => m * p).ToList(); MText?.TransformBy(m); }
    protected override void Deepen() { points = [.. points]; MText = (MText)MText?.Clone(); }
}

public enum ContentType { NoneContent = 0, BlockContent = 1, MTextContent = 2, ToleranceContent = 3 }

public class Solid : Entity
{
    private readonly Point3d[] corners = new Point3d[4];
    public Solid() { }
    public Solid(Point3d p0, Point3d p1, Point3d p2) : this(p0, p1, p2, p2) { }
    public Solid(Point3d p0, Point3d p1, Point3d p2, Point3d p3) { corners[0] = p0; corners[1] = p1; corners[2] = p2; corners[3] = p3; }
    public Point3d GetPointAt(short index) => corners[index];
    public void SetPointAt(short index, Point3d value) => corners[index] = value;
    public double Thickness { get; set; }
    internal override IEnumerable<Point3d> ExtentPoints() => corners;
    public override void TransformBy(Matrix3d m) { for (int i = 0; i < 4; i++) corners[i] = m * corners[i]; }
    protected override void Deepen() { var c = (Point3d[])corners.Clone(); for (int i = 0; i < 4; i++) corners[i] = c[i]; }
}

public class Face : Entity
{
    private readonly Point3d[] corners = new Point3d[4];
    public Face() { }
    public Face(Point3d p0, Point3d p1, Point3d p2, Point3d p3, bool e0, bool e1, bool e2, bool e3) { corners[0] = p0; corners[1] = p1; corners[2] = p2; corners[3] = p3; }
    public Point3d GetVertexAt(short index) => corners[index];
    public void SetVertexAt(short index, Point3d value) => corners[index] = value;
    internal override IEnumerable<Point3d> ExtentPoints() => corners;
    public override void TransformBy(Matrix3d m) { for (int i = 0; i < 4; i++) corners[i] = m * corners[i]; }
}

public class Viewport : Entity
{
    public Point3d CenterPoint { get; set; }
    public double Width { get; set; }
    public double Height { get; set; }
    public Point2d ViewCenter { get; set; }
    public double ViewHeight { get; set; }
    public bool On { get; set; } = true;
    public bool Locked { get; set; }
    public int Number => 1;
    internal override IEnumerable<Point3d> ExtentPoints() => [CenterPoint - new Vector3d(Width / 2, Height / 2, 0), CenterPoint + new Vector3d(Width / 2, Height / 2, 0)];
    public override void TransformBy(Matrix3d m) => CenterPoint = m * CenterPoint;
}

/// <summary>Crossing points of two entities, through their pieces (a block reference or region through what it explodes into).</summary>
internal static class Intersections
{
    public static void Find(Entity a, Entity b, Intersect mode, Plane projection, Point3dCollection points)
    {
        var pa = Pieces(a); var pb = Pieces(b);
        bool extA = mode is Intersect.ExtendThis or Intersect.ExtendBoth, extB = mode is Intersect.ExtendArgument or Intersect.ExtendBoth;
        foreach (var (segsA, unboundedA) in pa)
            foreach (var (segsB, unboundedB) in pb)
                for (int i = 0; i < segsA.Count; i++)
                    for (int j = 0; j < segsB.Count; j++)
                    {
                        bool ea = ExtendEnd(extA || unboundedA == 2, unboundedA, i, segsA.Count), eb = ExtendEnd(extB || unboundedB == 2, unboundedB, j, segsB.Count);
                        foreach (var (ta, tb) in SegMath.Cross(segsA[i], segsB[j], ea, eb))
                        {
                            // A ray goes on from its base point only.
                            if ((a is Ray && ta < -1e-9) || (b is Ray && tb < -1e-9)) continue;
                            var p = segsA[i].At(ta);
                            if (!points.Cast<Point3d>().Any(q => q.DistanceTo(p) < 1e-9)) points.Add(p);
                        }
                    }
    }
    /// <summary>A line or arc extends as a whole; a polyline at its first and last pieces; an xline always.</summary>
    private static bool ExtendEnd(bool extend, int unbounded, int index, int count) => extend && unbounded > 0 && (unbounded == 2 || count == 1 || index == 0 || index == count - 1);
    /// <summary>The entity's pieces: 0 bounded, 1 extendable, 2 infinite (xlines, rays).</summary>
    private static IEnumerable<(List<Seg>, int)> Pieces(Entity e)
    {
        switch (e)
        {
            case Xline or Ray: yield return ([.. ((Curve)e).Segs], 2); break;
            case Curve c: yield return ([.. c.Segs], c.Unbounded ? 1 : 0); break;
            case Region r: foreach (var ring in r.RingSegs()) yield return (ring, 0); break;
            case Hatch h: foreach (var l in h.LoopSegs) yield return (l, 0); break;
            case MPolygon m: foreach (var l in m.LoopSegs) yield return (l, 0); break;
            case BlockReference br: foreach (var part in br.Placed()) foreach (var x in Pieces(part)) yield return x; break;
            case DBText or MText or Dimension:
                {
                    var pts = ((Entity)e).ExtentPoints().ToList();
                    var box = new Extents3d(); box = Extents3d.Empty; foreach (var p in pts) box.AddPoint(p);
                    var a = box.MinPoint; var b = box.MaxPoint;
                    var c = new[] { a, new Point3d(b.X, a.Y, a.Z), b, new Point3d(a.X, b.Y, a.Z) };
                    yield return (Enumerable.Range(0, 4).Select(i => (Seg)new LineSeg(c[i], c[(i + 1) % 4])).ToList(), 0);
                    break;
                }
        }
    }
}

/// <summary>Copies objects between databases, bringing the layers, linetypes and blocks they need.</summary>
internal static class Cloner
{
    public static Entity Copy(Entity e, Database from, Database to, IdMapping map)
    {
        var c = (Entity)e.Clone();
        if (from != to)
        {
            if (from?.Layers.Find(e.Layer) is LayerTableRecord l) CopyLayer(l, to);
            if (e is BlockReference br && br.BlockTableRecord.Target is BlockTableRecord b)
                ((BlockReference)c).BlockTableRecord = CopyBlock(from, to, b.Name, b.Name, map, DuplicateRecordCloning.Ignore);
            foreach (var app in e.xdata.Select(x => x.App)) if (!to.RegApps.Has(app)) to.RegApps.Add(new RegAppTableRecord { Name = app });
        }
        if (e is BlockReference src)
        {
            var copy = (BlockReference)c; copy.Attributes = [];
            copy.pendingAttributes = src.Attributes.Where(a => !a.IsErased).Select(a => (AttributeReference)a.Target.Clone()).ToList();
        }
        return c;
    }
    public static ObjectId CopyLayer(LayerTableRecord l, Database to)
    {
        if (to.Layers.Has(l.Name)) return to.Layers[l.Name];
        var n = new LayerTableRecord { Name = l.Name, Color = l.Color, IsOff = l.IsOff, IsFrozen = l.IsFrozen, IsLocked = l.IsLocked, LineWeight = l.LineWeight, IsPlottable = l.IsPlottable };
        return to.Layers.Add(n);
    }
    public static ObjectId CopyBlock(Database from, Database to, string name, string newName, IdMapping map, DuplicateRecordCloning cloning)
    {
        var src = (BlockTableRecord)from.Blocks[name].Target;
        if (to.Blocks.Has(newName) && cloning != DuplicateRecordCloning.Replace) return to.Blocks[newName];
        BlockTableRecord target;
        if (to.Blocks.Has(newName)) { target = (BlockTableRecord)to.Blocks[newName].Target; foreach (var id in target.Entities.ToList()) id.Target.Erase(true); }
        else { target = new BlockTableRecord { Name = newName }; to.Blocks.Add(target); }
        target.Origin = src.Origin; target.Comments = src.Comments; target.Explodable = src.Explodable; target.Units = src.Units; target.Parameters = new(src.Parameters);
        foreach (var id in src) if (id.Target is Entity e) { var nid = target.AppendEntity(Copy(e, from, to, map)); map.Add(new IdPair(id, nid, true)); Attach(nid); }
        return target.ObjectId;
    }
    /// <summary>Adds the attribute copies that a copied block reference carries, once it is in a database.</summary>
    public static void Attach(ObjectId id)
    {
        if (id.Target is not BlockReference br || br.pendingAttributes == null) return;
        foreach (var a in br.pendingAttributes) br.AttributeCollection.AppendAttribute(a);
        br.pendingAttributes = null;
    }
    public static void CopyAll(Database from, Database to)
    {
        var map = new IdMapping();
        foreach (var l in from.Layers.Cast<ObjectId>().Select(i => (LayerTableRecord)i.Target)) CopyLayer(l, to);
        foreach (var b in from.Blocks.Cast<ObjectId>().Select(i => (BlockTableRecord)i.Target).Where(b => !b.IsLayout)) CopyBlock(from, to, b.Name, b.Name, map, DuplicateRecordCloning.Ignore);
        foreach (var id in from.ModelSpace) if (id.Target is Entity e) Attach(to.ModelSpace.AppendEntity(Copy(e, from, to, map)));
    }
}

[Flags]
public enum ObjectSnapModes { ModeEnd = 0x1, ModeMid = 0x2, ModeCen = 0x4, ModeNode = 0x8, ModeQuad = 0x10, ModeIns = 0x40, ModePerp = 0x80, ModeTan = 0x100, ModeNear = 0x200 }

/// <summary>Overrules an entity's object snap points; the base gives the entity's own (its grip points). The host
/// takes typed coordinates, which AutoCAD does not snap either, so only callers ask for them.</summary>
public abstract class OsnapOverrule : Overrule
{
    public virtual void GetObjectSnapPoints(Entity entity, ObjectSnapModes snapMode, IntPtr gsSelectionMark, Point3d pickPoint,
        Point3d lastPoint, Matrix3d viewTransform, Point3dCollection snapPoints, IntegerCollection geometryIds) =>
        entity.GetGripPoints(snapPoints, new IntegerCollection(), geometryIds);
    public virtual void GetObjectSnapPoints(Entity entity, ObjectSnapModes snapMode, IntPtr gsSelectionMark, Point3d pickPoint,
        Point3d lastPoint, Matrix3d viewTransform, Point3dCollection snapPoints, IntegerCollection geometryIds, Matrix3d insertionMat) =>
        entity.GetTransformedCopy(insertionMat).GetGripPoints(snapPoints, new IntegerCollection(), geometryIds);
}
