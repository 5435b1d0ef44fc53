// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices: the database-resident object and entity bases.
using System.Reflection;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.DatabaseServices;

/// <summary>
/// Keeps database-resident objects and entities in memory. An object gets its handle, owner and
/// database when a Database adds it. Changes reach the top transaction through Touch. Entities take
/// layer and linetype by name from their own or the working database.
/// </summary>
public abstract class DBObject : Drawable
{
    internal Database db;
    internal long handle;
    internal ObjectId ownerId;
    private bool erased;
    /// <summary>XData by application, in the order the applications were first written.</summary>
    internal List<(string App, List<TypedValue> Values)> xdata = [];
    internal ObjectId extensionDictionary;

    public ObjectId ObjectId => handle == 0 ? ObjectId.Null : new ObjectId(this);
    public override ObjectId Id => ObjectId;
    public override bool IsPersistent => handle != 0;
    public Handle Handle => new(handle);
    public ObjectId OwnerId { get => ownerId; internal set => ownerId = value; }
    public Database Database => db;
    public bool IsErased => erased;
    /// <summary>
    /// Fixed values in this stub. AutoCAD reports IsNewObject, IsWriteEnabled, IsModified and
    /// IsNotifyEnabled from how and when the object was opened.
    /// </summary>
    public bool IsNewObject => false;
    public bool IsWriteEnabled => true;
    public bool IsReadEnabled => true;
    public bool IsNotifyEnabled => false;
    public bool IsModified => true;
    public bool IsUndoing => false;
    public bool IsTransactionResident => handle != 0;
    public bool IsAProxy => false;
    public ObjectId ExtensionDictionary => extensionDictionary;

    public void UpgradeOpen() => db?.TransactionManager.TopTransaction?.Touch(this);
    /// <summary>
    /// DowngradeOpen, UpgradeFromNotify and DowngradeToNotify do nothing here, whereas AutoCAD
    /// changes the open mode.
    /// </summary>
    public void DowngradeOpen() { }
    public void UpgradeFromNotify() { }
    public void DowngradeToNotify(bool wasWritable) { }
    public void Erase() => Erase(true);
    public virtual void Erase(bool erasing)
    {
        db?.TransactionManager.TopTransaction?.Touch(this);
        erased = erasing;
    }
    public void CreateExtensionDictionary()
    {
        if (!extensionDictionary.IsNull) return;
        var d = new DBDictionary();
        (db ?? throw new Runtime.Exception(ErrorStatus.NotInDatabase)).AddObject(d, ObjectId);
        extensionDictionary = d.ObjectId;
    }
    public void ReleaseExtensionDictionary() => extensionDictionary = ObjectId.Null;

    public ResultBuffer XData
    {
        get => xdata.Count == 0 ? null : new ResultBuffer(xdata.SelectMany(a => a.Values.Prepend(new TypedValue((int)DxfCode.ExtendedDataRegAppName, a.App))).ToArray());
        set
        {
            if (value == null) return;
            db?.TransactionManager.TopTransaction?.Touch(this);
            List<TypedValue> current = null;
            foreach (var tv in value)
            {
                if (tv.TypeCode == (short)DxfCode.ExtendedDataRegAppName)
                {
                    string app = Convert.ToString(tv.Value);
                    var regapps = (db ?? HostApplicationServices.WorkingDatabase)?.RegApps;
                    if (regapps != null && !regapps.Has(app)) throw new Runtime.Exception(ErrorStatus.RegappIdNotFound, $"eRegappIdNotFound: {app}");
                    int i = xdata.FindIndex(a => string.Equals(a.App, app, StringComparison.OrdinalIgnoreCase));
                    current = [];
                    if (i >= 0) xdata[i] = (xdata[i].App, current); else xdata.Add((app, current));
                }
                else if (current == null) throw new Runtime.Exception(ErrorStatus.InvalidInput, "XData must start with a registered application name");
                else current.Add(tv);
            }
            xdata.RemoveAll(a => a.Values.Count == 0);
        }
    }
    public ResultBuffer GetXDataForApplication(string app)
    {
        var a = xdata.FirstOrDefault(x => string.Equals(x.App, app, StringComparison.OrdinalIgnoreCase));
        return a.App == null ? null : new ResultBuffer(a.Values.Prepend(new TypedValue((int)DxfCode.ExtendedDataRegAppName, a.App)).ToArray());
    }

    /// <summary>A copy that is not in any database (AutoCAD's Clone).</summary>
    public override object Clone()
    {
        var c = DeepCopy();
        c.db = null; c.handle = 0; c.ownerId = ObjectId.Null; c.erased = false; c.extensionDictionary = ObjectId.Null;
        return c;
    }
    internal DBObject DeepCopy() { var c = (DBObject)MemberwiseClone(); c.xdata = xdata.Select(a => (a.App, a.Values.ToList())).ToList(); c.Deepen(); return c; }
    /// <summary>Copies the mutable collections that a member-wise copy would share.</summary>
    protected virtual void Deepen() { }
    /// <summary>Puts back every field from a snapshot (transaction abort).</summary>
    internal void RestoreFrom(DBObject snapshot)
    {
        for (var t = GetType(); t != null && t != typeof(object); t = t.BaseType)
            foreach (var f in t.GetFields(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly))
                f.SetValue(this, f.GetValue(snapshot));
    }
    /// <summary>
    /// Empty in this stub; AutoCAD swaps the ids of the two objects.
    /// </summary>
    public virtual void SwapIdWith(ObjectId otherId, bool swapXdata, bool swapExtDictionary) { }
    /// <summary>
    /// Close and Cancel do nothing here, whereas AutoCAD closes the object, with Cancel discarding
    /// its changes.
    /// </summary>
    public void Close() { }
    public void Cancel() { }
    public override string ToString() => $"{GetType().Name}({Handle})";
}

public abstract class Entity : DBObject
{
    private string layer = "0";
    /// <summary>Whether the layer was given; one that was not is the current layer when the entity is appended.</summary>
    internal bool layerSet;
    private Color color = Color.FromColorIndex(ColorMethod.ByLayer, 256);
    private string linetype = "ByLayer";
    private Transparency transparency;
    public string Layer
    {
        get => layer;
        set
        {
            var layers = (db ?? HostApplicationServices.WorkingDatabase)?.Layers;
            if (layers != null && !layers.Has(value)) throw new Runtime.Exception(ErrorStatus.KeyNotFound, $"eKeyNotFound: no layer {value}");
            layer = layers == null ? value : ((LayerTableRecord)layers[value].Target).Name;
            layerSet = true;
        }
    }
    public ObjectId LayerId
    {
        get { var layers = (db ?? HostApplicationServices.WorkingDatabase)?.Layers; return layers != null && layers.Has(layer) ? layers[layer] : ObjectId.Null; }
        set { layer = ((LayerTableRecord)value.Target).Name; layerSet = true; }
    }
    public Color Color { get => color; set => color = value; }
    public int ColorIndex { get => color.ColorIndex; set => color = Color.FromColorIndex(value == 256 ? ColorMethod.ByLayer : value == 0 ? ColorMethod.ByBlock : ColorMethod.ByAci, (short)value); }
    public EntityColor EntityColor => new(color.ColorIndex);
    public string Linetype { get => linetype; set => linetype = value; }
    public ObjectId LinetypeId
    {
        get { var t = (db ?? HostApplicationServices.WorkingDatabase)?.Linetypes; return t != null && t.Has(linetype) ? t[linetype] : ObjectId.Null; }
        set => linetype = ((SymbolTableRecord)value.Target).Name;
    }
    public double LinetypeScale { get; set; } = 1;
    public LineWeight LineWeight { get; set; } = LineWeight.ByLayer;
    public bool Visible { get; set; } = true;
    public Transparency Transparency { get => transparency; set => transparency = value; }
    public string Material { get; set; } = "ByLayer";
    public string PlotStyleName { get; set; } = "ByLayer";
    public bool CastShadows { get; set; }
    public bool ReceiveShadows { get; set; }
    public ObjectId BlockId => OwnerId;
    public string BlockName => OwnerId.Target is BlockTableRecord b ? b.Name : "";
    public virtual bool IsPlanar => true;
    public virtual Matrix3d Ecs => Matrix3d.Identity;
    public virtual CollisionType CollisionType => CollisionType.Box;

    /// <summary>Bounding box; AutoCAD throws for an entity without extents.</summary>
    public Extents3d GeometricExtents
    {
        get
        {
            var e = Extents3d.Empty;
            foreach (var p in ExtentPoints()) e.AddPoint(p);
            if (e.IsEmpty) throw new Runtime.Exception(ErrorStatus.InvalidExtents, "eInvalidExtents");
            return e;
        }
    }
    public Extents3d? Bounds { get { try { return GeometricExtents; } catch (Runtime.Exception) { return null; } } }
    /// <summary>Points whose box is the entity's extents.</summary>
    internal abstract IEnumerable<Point3d> ExtentPoints();

    public abstract void TransformBy(Matrix3d transform);
    /// <summary>The plane the entity lies in: through its first point, square to its normal.</summary>
    public Plane GetPlane() => new(this is Region r ? new Point3d(0, 0, r.Elevation) : ExtentPoints().FirstOrDefault(), this switch
    {
        Curve c => c.Normal, DBText t => t.Normal, MText m => m.Normal, BlockReference b => b.Normal, Hatch h => h.Normal, DBPoint p => p.Normal, _ => Vector3d.ZAxis,
    });
    public virtual Entity GetTransformedCopy(Matrix3d transform) { var c = (Entity)Clone(); c.TransformBy(transform); return c; }
    public virtual void Explode(DBObjectCollection entitySet) => throw new Runtime.Exception(ErrorStatus.NotApplicable, "eNotApplicable");

    public void SetDatabaseDefaults() => SetDatabaseDefaults(HostApplicationServices.WorkingDatabase);
    /// <summary>
    /// Sets only the layer, from the database's current layer. AutoCAD also applies the database's
    /// current color, linetype, linetype scale, lineweight and other defaults.
    /// </summary>
    public void SetDatabaseDefaults(Database database)
    {
        if (database == null) return;
        layer = database.ClayerName;
        layerSet = true;
    }
    public void SetPropertiesFrom(Entity other)
    {
        layer = other.layer; layerSet = true; color = other.color; linetype = other.linetype; LineWeight = other.LineWeight;
        LinetypeScale = other.LinetypeScale; Visible = other.Visible; transparency = other.transparency;
    }
    /// <summary>
    /// Highlighting and drawing calls do nothing in this stub, while AutoCAD changes how the entity
    /// is shown.
    /// </summary>
    public void Highlight() { }
    public void Unhighlight() { }
    public void Draw() { }
    public void RecordGraphicsModified(bool setModified) { }
    public void Highlight(FullSubentityPath path, bool highlightAll) { }
    public void Unhighlight(FullSubentityPath path, bool highlightAll) { }

    public void IntersectWith(Entity other, Intersect mode, Point3dCollection points, IntPtr thisGsMarker, IntPtr otherGsMarker) =>
        Intersections.Find(this, other, mode, null, points);
    public void IntersectWith(Entity other, Intersect mode, Point3dCollection points, long thisGsMarker, long otherGsMarker) =>
        Intersections.Find(this, other, mode, null, points);
    public void IntersectWith(Entity other, Intersect mode, Plane projectionPlane, Point3dCollection points, IntPtr thisGsMarker, IntPtr otherGsMarker) =>
        Intersections.Find(this, other, mode, projectionPlane, points);
    public void IntersectWith(Entity other, Intersect mode, Plane projectionPlane, Point3dCollection points, long thisGsMarker, long otherGsMarker) =>
        Intersections.Find(this, other, mode, projectionPlane, points);

    /// <summary>
    /// Ignores snapModes and geometryIds and gives the extent points, or a subclass's override,
    /// rather than AutoCAD's grips for the entity.
    /// </summary>
    public void GetGripPoints(Point3dCollection points, IntegerCollection snapModes, IntegerCollection geometryIds) { foreach (var p in GripPoints()) points.Add(p); }
    public void GetStretchPoints(Point3dCollection points) { foreach (var p in GripPoints()) points.Add(p); }
    internal virtual IEnumerable<Point3d> GripPoints() => ExtentPoints();
    public override bool WorldDraw(WorldDraw wd) { wd.Geometry.Draw(this); return true; }
}

public enum CollisionType { None = 0, Box = 1 }

public class FullSubentityPath
{
    public FullSubentityPath(ObjectId[] objectIds, SubentityId subentId) { ObjectIds = objectIds; SubentId = subentId; }
    public static FullSubentityPath Null { get; } = new([], SubentityId.Null);
    public ObjectId[] GetObjectIds() => ObjectIds;
    public ObjectId[] ObjectIds { get; }
    public SubentityId SubentId { get; }
}

public struct SubentityId
{
    public SubentityId(SubentityType type, IntPtr index) { Type = type; IndexPtr = index; }
    public SubentityType Type { get; }
    public IntPtr IndexPtr { get; }
    public static SubentityId Null => default;
}

public enum SubentityType { Null = 0, Face = 1, Edge = 2, Vertex = 3 }

/// <summary>Entity type names as DXF and selection filters use them.</summary>
internal static class DxfNames
{
    private static readonly Dictionary<Type, string> names = new()
    {
        [typeof(Line)] = "LINE", [typeof(Polyline)] = "LWPOLYLINE", [typeof(Polyline2d)] = "POLYLINE", [typeof(Polyline3d)] = "POLYLINE",
        [typeof(Circle)] = "CIRCLE", [typeof(Arc)] = "ARC", [typeof(BlockReference)] = "INSERT", [typeof(DBText)] = "TEXT",
        [typeof(MText)] = "MTEXT", [typeof(Hatch)] = "HATCH", [typeof(Region)] = "REGION", [typeof(MPolygon)] = "MPOLYGON",
        [typeof(AlignedDimension)] = "DIMENSION", [typeof(RotatedDimension)] = "DIMENSION",
        [typeof(DBPoint)] = "POINT", [typeof(Xline)] = "XLINE", [typeof(Ray)] = "RAY", [typeof(Ellipse)] = "ELLIPSE",
        [typeof(Spline)] = "SPLINE", [typeof(AttributeDefinition)] = "ATTDEF", [typeof(AttributeReference)] = "ATTRIB",
        [typeof(Leader)] = "LEADER", [typeof(MLeader)] = "MULTILEADER", [typeof(Solid)] = "SOLID", [typeof(Face)] = "3DFACE",
        [typeof(Viewport)] = "VIEWPORT", [typeof(OrdinateDimension)] = "DIMENSION", [typeof(Mline)] = "MLINE", [typeof(RasterImage)] = "IMAGE",
    };
    public static string Of(Type t)
    {
        for (; t != null; t = t.BaseType) if (names.TryGetValue(t, out var n)) return n;
        return "";
    }
}
