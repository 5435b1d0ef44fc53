// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices: the drawing database and its transactions.
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.DatabaseServices;

/// <summary>
/// Holds a drawing as a map of objects keyed by handle, built with the standard tables,
/// dictionaries and records, and reads and writes it in a text format of its own. Transactions form
/// a stack in TransactionManager: opening for write snapshots an object, Commit hands snapshots to
/// the enclosing transaction, and Abort or Dispose without Commit restores them and drops created
/// objects.
/// </summary>
public static class HostApplicationServices
{
    public static Database WorkingDatabase { get; set; }
    public static HostApplicationServicesCurrent Current { get; } = new();
    /// <summary>
    /// Only checks that the path exists; AutoCAD also searches its support paths before failing.
    /// </summary>
    public static string FindFile(string fileName, Database database, FindFileHint hint) =>
        File.Exists(fileName) ? fileName : throw new Runtime.Exception(ErrorStatus.KeyNotFound, "file not found: " + fileName);
}

public class HostApplicationServicesCurrent
{
    public string FindFile(string fileName, Database database, FindFileHint hint) => HostApplicationServices.FindFile(fileName, database, hint);
}

public enum FindFileHint { Default = 0, FontFile = 1, CompiledShapeFile = 2, TrueTypeFontFile = 3, EmbeddedImageFile = 4, XRefDrawing = 5, PatternFile = 6, ArxApplication = 7 }

public class Database : DisposableWrapper
{
    private long nextHandle = 1;
    internal readonly Dictionary<long, DBObject> Objects = [];
    /// <summary>System variables kept per drawing, by upper-case name.</summary>
    internal readonly Dictionary<string, object> Variables = new(StringComparer.OrdinalIgnoreCase);

    public Database() : this(true, true) { }
    public Database(bool buildDefaultDrawing, bool noDocument)
    {
        TransactionManager = new TransactionManager(this);
        BlockTableId = AddObject(new BlockTable(), ObjectId.Null);
        LayerTableId = AddObject(new LayerTable(), ObjectId.Null);
        LinetypeTableId = AddObject(new LinetypeTable(), ObjectId.Null);
        TextStyleTableId = AddObject(new TextStyleTable(), ObjectId.Null);
        DimStyleTableId = AddObject(new DimStyleTable(), ObjectId.Null);
        RegAppTableId = AddObject(new RegAppTable(), ObjectId.Null);
        ViewTableId = AddObject(new ViewTable(), ObjectId.Null);
        ViewportTableId = AddObject(new ViewportTable(), ObjectId.Null);
        UcsTableId = AddObject(new UcsTable(), ObjectId.Null);
        NamedObjectsDictionaryId = AddObject(new DBDictionary(), ObjectId.Null);
        var nod = (DBDictionary)NamedObjectsDictionaryId.Target;
        foreach (var name in new[] { "ACAD_GROUP", "ACAD_TABLESTYLE", "ACAD_MLEADERSTYLE" }) nod.SetAt(name, new DBDictionary());
        TablestyleDictionaryId = nod.GetAt("ACAD_TABLESTYLE");
        MLeaderStyleDictionaryId = nod.GetAt("ACAD_MLEADERSTYLE");
        GroupDictionaryId = nod.GetAt("ACAD_GROUP");
        var ts = new TableStyle { Name = "Standard" };
        Tablestyle = ((DBDictionary)TablestyleDictionaryId.Target).SetAt("Standard", ts);
        Blocks.Add(new BlockTableRecord { Name = BlockTableRecord.ModelSpace });
        Blocks.Add(new BlockTableRecord { Name = BlockTableRecord.PaperSpace });
        Layers.Add(new LayerTableRecord { Name = "0" });
        foreach (var lt in new[] { "ByBlock", "ByLayer", "Continuous" }) Linetypes.Add(new LinetypeTableRecord { Name = lt });
        Textstyle = TextStyles.Add(new TextStyleTableRecord { Name = "Standard", FileName = "txt" });
        Dimstyle = DimStyles.Add(new DimStyleTableRecord { Name = "Standard" });
        RegApps.Add(new RegAppTableRecord { Name = "ACAD" });
        Clayer = Layers["0"];
    }

    /// <summary>Gives an object a handle in this database and sets its owner.</summary>
    internal ObjectId AddObject(DBObject obj, ObjectId owner)
    {
        if (obj.db != null && obj.handle != 0) throw new Runtime.Exception(ErrorStatus.InvalidInput, "eAlreadyInDb");
        obj.db = this; obj.handle = nextHandle++; obj.ownerId = owner;
        Objects[obj.handle] = obj;
        TransactionManager.TopTransaction?.Created(obj);
        return obj.ObjectId;
    }
    internal void RemoveObject(DBObject obj) => Objects.Remove(obj.handle);
    internal void ReserveHandle(long h) { if (h >= nextHandle) nextHandle = h + 1; }
    internal T Table<T>(ObjectId id) where T : DBObject => (T)id.Target;
    internal BlockTable Blocks => Table<BlockTable>(BlockTableId);
    internal LayerTable Layers => Table<LayerTable>(LayerTableId);
    internal LinetypeTable Linetypes => Table<LinetypeTable>(LinetypeTableId);
    internal TextStyleTable TextStyles => Table<TextStyleTable>(TextStyleTableId);
    internal DimStyleTable DimStyles => Table<DimStyleTable>(DimStyleTableId);
    internal RegAppTable RegApps => Table<RegAppTable>(RegAppTableId);
    internal BlockTableRecord ModelSpace => (BlockTableRecord)Blocks[BlockTableRecord.ModelSpace].Target;
    internal string ClayerName => Clayer.Target is LayerTableRecord l ? l.Name : "0";

    public TransactionManager TransactionManager { get; }
    public ObjectId BlockTableId { get; }
    public ObjectId LayerTableId { get; }
    public ObjectId LinetypeTableId { get; }
    public ObjectId TextStyleTableId { get; }
    public ObjectId DimStyleTableId { get; }
    public ObjectId RegAppTableId { get; }
    public ObjectId ViewTableId { get; }
    public ObjectId ViewportTableId { get; }
    public ObjectId UcsTableId { get; }
    public ObjectId NamedObjectsDictionaryId { get; }
    public ObjectId GroupDictionaryId { get; }
    public ObjectId TableStyleDictionaryId => TablestyleDictionaryId;
    public ObjectId TablestyleDictionaryId { get; }
    public ObjectId MLeaderStyleDictionaryId { get; }
    /// <summary>
    /// Always model space here; AutoCAD gives the paper space block when TileMode is off.
    /// </summary>
    public ObjectId CurrentSpaceId => Blocks[BlockTableRecord.ModelSpace];
    public ObjectId Clayer { get; set; }
    public ObjectId Dimstyle { get; set; }
    public ObjectId Textstyle { get; set; }
    public ObjectId Tablestyle { get; set; }
    /// <summary>
    /// Always the ByLayer linetype, and the setter ignores its value, unlike AutoCAD, where CELTYPE
    /// can be set.
    /// </summary>
    public ObjectId Celtype { get => Linetypes["ByLayer"]; set { } }
    public ObjectId MLeaderstyle { get; set; }
    public Colors.Color Cecolor { get; set; } = Colors.Color.FromColorIndex(Colors.ColorMethod.ByLayer, 256);
    public LineWeight Celweight { get; set; } = LineWeight.ByLayer;
    public string Filename { get; internal set; } = "";
    public string OriginalFileName => Filename;
    public bool TileMode { get; set; } = true;
    public int Pdmode { get => Get("PDMODE", 0); set => Variables["PDMODE"] = value; }
    public double Pdsize { get => Get("PDSIZE", 0.0); set => Variables["PDSIZE"] = value; }
    public bool LineWeightDisplay { get => Get("LWDISPLAY", false); set => Variables["LWDISPLAY"] = value; }
    public bool Orthomode { get => Get("ORTHOMODE", false); set => Variables["ORTHOMODE"] = value; }
    public double Ltscale { get => Get("LTSCALE", 1.0); set => Variables["LTSCALE"] = value; }
    public double Textsize { get => Get("TEXTSIZE", 2.5); set => Variables["TEXTSIZE"] = value; }
    public double Dimscale { get => Get("DIMSCALE", 1.0); set => Variables["DIMSCALE"] = value; }
    public UnitsValue Insunits { get => Get("INSUNITS", UnitsValue.Millimeters); set => Variables["INSUNITS"] = value; }
    public int Lunits { get => Get("LUNITS", 2); set => Variables["LUNITS"] = value; }
    public int Luprec { get => Get("LUPREC", 4); set => Variables["LUPREC"] = value; }
    public bool Measurement => Get("MEASUREMENT", 1) == 1;
    public Point3d Extmin => Extents().MinPoint;
    public Point3d Extmax => Extents().MaxPoint;
    public Point3d Insbase { get; set; }
    internal T Get<T>(string name, T fallback) => Variables.TryGetValue(name, out var v) ? (T)Convert.ChangeType(v, typeof(T)) : fallback;
    private Extents3d Extents()
    {
        var e = Extents3d.Empty;
        foreach (var id in ModelSpace) if (id.Target is Entity ent && ent.Bounds is Extents3d b) e.AddExtents(b);
        return e.IsEmpty ? new Extents3d(Point3d.Origin, Point3d.Origin) : e;
    }
    /// <summary>
    /// Empty in this stub: Extmin and Extmax are instead computed from model-space bounds on every
    /// read.
    /// </summary>
    public void UpdateExt(bool bExact) { }

    /// <summary>
    /// createIfNotFound and identifier are ignored, so an unknown handle always throws, unlike
    /// AutoCAD with createIfNotFound set.
    /// </summary>
    public ObjectId GetObjectId(bool createIfNotFound, Handle handle, int identifier) =>
        Objects.TryGetValue(handle.Value, out var o) ? o.ObjectId : throw new Runtime.Exception(ErrorStatus.KeyNotFound, "eUnknownHandle");
    public bool TryGetObjectId(Handle handle, out ObjectId id) { id = Objects.TryGetValue(handle.Value, out var o) ? o.ObjectId : ObjectId.Null; return !id.IsNull; }

    /// <summary>Reads a drawing in the stand-in's own text format.</summary>
    public void ReadDwgFile(string fileName, FileShare share, bool allowCPConversion, string password) => ReadDwgFile(fileName);
    /// <summary>
    /// The open mode, share mode, conversion flag and password are ignored.
    /// </summary>
    public void ReadDwgFile(string fileName, FileOpenMode mode, bool allowCPConversion, string password) => ReadDwgFile(fileName);
    private void ReadDwgFile(string fileName)
    {
        if (!File.Exists(fileName)) throw new Runtime.Exception(ErrorStatus.KeyNotFound, "eFileNotFound: " + fileName);
        DrawingFile.Read(this, fileName);
        Filename = Path.GetFullPath(fileName);
    }
    public void CloseInput(bool closeFile) { }
    public void SaveAs(string fileName, DwgVersion version) { DrawingFile.Write(this, fileName); Filename = Path.GetFullPath(fileName); }
    public void SaveAs(string fileName, bool bBakAndRename, DwgVersion version, object security) => SaveAs(fileName, version);
    public void Save() => DrawingFile.Write(this, Filename);

    /// <summary>Copies the named block of another database (with the layers and styles it uses) into this one.</summary>
    public ObjectId Insert(string blockName, Database source, bool preserveSourceDatabase)
    {
        var map = new IdMapping();
        var src = (BlockTableRecord)source.Blocks[BlockTableRecord.ModelSpace].Target;
        var btr = new BlockTableRecord { Name = blockName, Origin = source.Insbase };
        var id = Blocks.Has(blockName) ? Blocks[blockName] : Blocks.Add(btr);
        btr = (BlockTableRecord)id.Target;
        foreach (var e in src.Cast<ObjectId>().Select(i => i.Target).OfType<Entity>()) btr.AppendEntity(Cloner.Copy(e, source, this, map));
        return id;
    }
    public ObjectId Insert(string blockName, string sourceBlockName, Database source, bool preserveSourceDatabase) =>
        Cloner.CopyBlock(source, this, sourceBlockName, blockName, new IdMapping(), DuplicateRecordCloning.Ignore);

    /// <summary>Copies objects of one database under an owner of another (block definitions with their contents), whichever
    /// of the two it is called on.</summary>
    public void WblockCloneObjects(ObjectIdCollection ids, ObjectId owner, IdMapping mapping, DuplicateRecordCloning cloning, bool deferTranslation)
    {
        var to = owner.Database ?? this;
        foreach (ObjectId id in ids)
        {
            switch (id.Target)
            {
                case BlockTableRecord b: mapping.Add(new IdPair(id, Cloner.CopyBlock(id.Database, to, b.Name, b.Name, mapping, cloning), true)); break;
                case LayerTableRecord l: mapping.Add(new IdPair(id, Cloner.CopyLayer(l, to), true)); break;
                case Entity e when owner.Target is BlockTableRecord target:
                    var copy = Cloner.Copy(e, id.Database, to, mapping);
                    mapping.Add(new IdPair(id, target.AppendEntity(copy), true)); break;
                case DBObject o when owner.Target is DBDictionary dict:
                    var name = ((DBDictionary)o.OwnerId.Target)?.NameOf(id) ?? o.Handle.ToString();
                    var c = o.DeepCopy(); c.db = null; c.handle = 0;
                    mapping.Add(new IdPair(id, dict.SetAt(name, c), true)); break;
            }
        }
    }
    public void DeepCloneObjects(ObjectIdCollection ids, ObjectId owner, IdMapping mapping, bool deferTranslation) =>
        WblockCloneObjects(ids, owner, mapping, DuplicateRecordCloning.Ignore, deferTranslation);
    public Database Wblock() { var d = new Database(true, true); Cloner.CopyAll(this, d); return d; }

    /// <summary>
    /// Does not read fileName. It adds a record with no definition, named after the linetype,
    /// whereas AutoCAD loads the definition from the file.
    /// </summary>
    public void LoadLineTypeFile(string linetypeName, string fileName)
    {
        if (!Linetypes.Has(linetypeName)) Linetypes.Add(new LinetypeTableRecord { Name = linetypeName, AsciiDescription = linetypeName });
    }
    /// <summary>
    /// Purge leaves the ids unchanged, whereas AutoCAD removes those that cannot be purged; Audit
    /// does nothing.
    /// </summary>
    public void Purge(ObjectIdCollection ids) { }
    public void Audit(bool fixErrors, bool echo) { }
    public override void Dispose() { }
}

public enum UnitsValue { Undefined = 0, Inches = 1, Feet = 2, Millimeters = 4, Centimeters = 5, Meters = 6 }

public class TransactionManager
{
    private readonly Database db;
    internal readonly List<Transaction> Stack = [];
    internal TransactionManager(Database db) { this.db = db; }
    public Transaction StartTransaction() { var t = new Transaction(this); Stack.Add(t); return t; }
    /// <summary>Not on the stack of transactions, as in AutoCAD: the transactions started while it is open are not nested in it.</summary>
    public OpenCloseTransaction StartOpenCloseTransaction() => new OpenCloseTransaction(this);
    public Transaction TopTransaction => Stack.Count == 0 ? null : Stack[Stack.Count - 1];
    public int NumberOfActiveTransactions => Stack.Count;
    public DBObject GetObject(ObjectId id, OpenMode mode) => GetObject(id, mode, false, false);
    public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased) => GetObject(id, mode, openErased, false);
    public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased, bool forceOpenOnLockedLayer) =>
        (TopTransaction ?? throw new Runtime.Exception(ErrorStatus.NotApplicable, "eNoActiveTransactions")).GetObject(id, mode, openErased, forceOpenOnLockedLayer);
    public void AddNewlyCreatedDBObject(DBObject obj, bool add) => TopTransaction?.AddNewlyCreatedDBObject(obj, add);
    /// <summary>
    /// Graphics flushing does nothing in this stub.
    /// </summary>
    public void QueueForGraphicsFlush() { }
    public void FlushGraphics() { }
    public void EnableGraphicsFlush(bool doEnable) { }
    public Database Database => db;
}

/// <summary>Changes made through a transaction stay on Commit and are put back on Abort (or Dispose without Commit).</summary>
public class Transaction : DisposableWrapper
{
    private readonly TransactionManager manager;
    private readonly Dictionary<DBObject, DBObject> snapshots = [];
    private readonly List<DBObject> created = [];
    private bool ended;
    internal Transaction(TransactionManager manager) { this.manager = manager; }
    public TransactionManager TransactionManager => manager;

    public DBObject GetObject(ObjectId id, OpenMode mode) => GetObject(id, mode, false, false);
    public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased) => GetObject(id, mode, openErased, false);
    public virtual DBObject GetObject(ObjectId id, OpenMode mode, bool openErased, bool forceOpenOnLockedLayer)
    {
        var o = id.Open(mode, openErased, forceOpenOnLockedLayer);
        if (mode == OpenMode.ForWrite)
        {
            if (!forceOpenOnLockedLayer && o is Entity e && e.LayerId.Target is LayerTableRecord l && l.IsLocked)
                throw new Runtime.Exception(ErrorStatus.OnLockedLayer, "eOnLockedLayer");
            Touch(o);
        }
        return o;
    }
    public T GetObject<T>(ObjectId id, OpenMode mode) where T : DBObject => (T)GetObject(id, mode);
    /// <summary>Keeps the object's state from before this transaction changed it.</summary>
    internal void Touch(DBObject o)
    {
        if (ended || o.handle == 0 || snapshots.ContainsKey(o) || created.Contains(o)) return;
        snapshots[o] = o.DeepCopy();
    }
    internal void Created(DBObject o) { if (!ended) created.Add(o); }
    public void AddNewlyCreatedDBObject(DBObject obj, bool add)
    {
        if (!add || obj.handle == 0) return;
        if (!created.Contains(obj)) created.Add(obj);
    }
    public void Commit()
    {
        if (ended) return;
        End();
        var parent = this is OpenCloseTransaction ? null : manager.TopTransaction;
        if (parent == null) return;
        foreach (var kv in snapshots) if (!parent.snapshots.ContainsKey(kv.Key) && !parent.created.Contains(kv.Key)) parent.snapshots[kv.Key] = kv.Value;
        parent.created.AddRange(created);
    }
    public void Abort()
    {
        if (ended) return;
        End();
        foreach (var kv in snapshots) kv.Key.RestoreFrom(kv.Value);
        foreach (var o in created)
        {
            if (o.OwnerId.Target is BlockTableRecord b) b.Remove(o.ObjectId);
            o.db?.RemoveObject(o);
            o.Erase(true);
        }
    }
    private void End() { ended = true; manager.Stack.Remove(this); }
    public override void Dispose() { if (!ended) Abort(); base.Dispose(); }
    public DBObject[] GetAllObjects() => [.. snapshots.Keys, .. created];
}

public class OpenCloseTransaction : Transaction
{
    internal OpenCloseTransaction(TransactionManager manager) : base(manager) { }
}
