// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices: symbol tables (blocks, layers, linetypes,
// text and dimension styles, registered applications, views), dictionaries and Xrecords.
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.DatabaseServices;

public abstract class SymbolTableRecord : DBObject
{
    public string Name { get; set; } = "";
    public bool IsDependent => Name.Contains('|');
    /// <summary>
    /// IsResolved is always true in this stub, whereas AutoCAD gives false for a record that
    /// depends on an external reference that is not resolved.
    /// </summary>
    public bool IsResolved => true;
}

public abstract class SymbolTable : DBObject, IEnumerable<ObjectId>
{
    internal List<ObjectId> Records = [];
    public bool IncludingErased { get; set; }
    public bool Has(string name) => Find(name) != null;
    public bool Has(ObjectId id) => Records.Contains(id) && !id.IsErased;
    public ObjectId this[string name] => Find(name)?.ObjectId ?? throw new Runtime.Exception(ErrorStatus.KeyNotFound, $"eKeyNotFound: {name}");
    internal SymbolTableRecord Find(string name) =>
        Records.Select(r => (SymbolTableRecord)r.Target).FirstOrDefault(r => !r.IsErased && string.Equals(r.Name, name, StringComparison.OrdinalIgnoreCase));
    public ObjectId Add(SymbolTableRecord record)
    {
        if (Has(record.Name)) throw new Runtime.Exception(ErrorStatus.DuplicateRecordName, $"eDuplicateRecordName: {record.Name}");
        db?.TransactionManager.TopTransaction?.Touch(this);
        var id = db.AddObject(record, ObjectId);
        Records.Add(id);
        if (record is BlockTableRecord { pending: { } entities } block) { block.pending = null; foreach (var e in entities) block.AppendEntity(e); }
        return id;
    }
    public ObjectId GetAt(string name) => Has(name) ? this[name] : ObjectId.Null;
    public IEnumerator<ObjectId> GetEnumerator() => Records.Where(r => IncludingErased || !r.IsErased).ToList().GetEnumerator();
    System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
    protected override void Deepen() { Records = [.. Records]; }
}

public class BlockTable : SymbolTable { }
/// <summary>
/// GenerateUsageData has an empty body in this stub; in AutoCAD it works out which layers are in
/// use, the value that LayerTableRecord.IsUsed then reports.
/// </summary>
public class LayerTable : SymbolTable { public void GenerateUsageData() { } }
public class LinetypeTable : SymbolTable { }
public class TextStyleTable : SymbolTable { }
public class DimStyleTable : SymbolTable { }
public class RegAppTable : SymbolTable { }
public class ViewTable : SymbolTable { }
public class ViewportTable : SymbolTable { }
public class UcsTable : SymbolTable { }

public class BlockTableRecord : SymbolTableRecord, IEnumerable<ObjectId>
{
    public const string ModelSpace = "*Model_Space";
    public const string PaperSpace = "*Paper_Space";
    internal List<ObjectId> Entities = [];
    public Point3d Origin { get; set; }
    public string Comments { get; set; } = "";
    public bool Explodable { get; set; } = true;
    public BlockScaling BlockScaling { get; set; } = BlockScaling.Any;
    public UnitsValue Units { get; set; } = UnitsValue.Undefined;
    public bool IncludingErased { get; set; }
    public bool IsLayout => Name.StartsWith("*Model_Space", StringComparison.OrdinalIgnoreCase) || Name.StartsWith("*Paper_Space", StringComparison.OrdinalIgnoreCase);
    public bool IsAnonymous => Name.StartsWith("*") && !IsLayout;
    /// <summary>The parameters of a dynamic block by name, with their default values (the file's param="Name=value").</summary>
    internal Dictionary<string, double> Parameters = [];
    public bool IsDynamicBlock => Parameters.Count > 0;
    /// <summary>
    /// Both flags are always false in this stub; in AutoCAD they are true for the block of an
    /// attached or overlaid external reference.
    /// </summary>
    public bool IsFromExternalReference => false;
    public bool IsFromOverlayReference => false;
    public bool IsDependent2 => false;
    /// <summary>
    /// LayoutId is always null in this stub, whereas AutoCAD gives the id of the layout that owns a
    /// model or paper space block.
    /// </summary>
    public ObjectId LayoutId => ObjectId.Null;
    public bool HasAttributeDefinitions => Entities.Any(e => e.Target is AttributeDefinition && !e.IsErased);
    public System.Drawing.Bitmap PreviewIcon { get; set; }

    /// <summary>Entities appended before the block is in a database; they go in when it is added.</summary>
    internal List<Entity> pending;
    public ObjectId AppendEntity(Entity entity)
    {
        if (Database == null) { (pending ??= []).Add(entity); return ObjectId.Null; }
        var owner = Database;
        owner.TransactionManager.TopTransaction?.Touch(this);
        if (!entity.layerSet && IsLayout) entity.SetDatabaseDefaults(owner);
        var id = owner.AddObject(entity, ObjectId);
        Entities.Add(id);
        return id;
    }
    internal void Remove(ObjectId id) => Entities.Remove(id);
    private ObjectId drawOrderTableId;
    /// <summary>The block's draw order table, made on first use.</summary>
    public ObjectId DrawOrderTableId =>
        drawOrderTableId.IsNull && Database != null ? drawOrderTableId = Database.AddObject(new DrawOrderTable { BlockId = ObjectId }, ObjectId) : drawOrderTableId;
    public IEnumerator<ObjectId> GetEnumerator() => Entities.Where(e => IncludingErased || !e.IsErased).ToList().GetEnumerator();
    System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
    /// <summary>The references to this block in its database.</summary>
    public ObjectIdCollection GetBlockReferenceIds(bool directOnly, bool forceValidity) =>
        new(Database?.Objects.Values.OfType<BlockReference>().Where(r => !r.IsErased && r.BlockTableRecord == ObjectId && r.OwnerId.Target is BlockTableRecord).Select(r => r.ObjectId).ToArray() ?? []);
    /// <summary>
    /// Gives an empty collection in this stub; AutoCAD lists the anonymous blocks that a dynamic
    /// block's references use.
    /// </summary>
    public ObjectIdCollection GetAnonymousBlockIds() => new();
    /// <summary>
    /// Does nothing in this stub; AutoCAD rebuilds the anonymous blocks of a dynamic block's
    /// references from its definition.
    /// </summary>
    public void UpdateAnonymousBlocks() { }
    protected override void Deepen() { Entities = [.. Entities]; }
}

public enum BlockScaling { Any = 0, Uniform = 1 }

public class LayerTableRecord : SymbolTableRecord
{
    public Color Color { get; set; } = Color.FromColorIndex(ColorMethod.ByAci, 7);
    public bool IsFrozen { get; set; }
    public bool IsOff { get; set; }
    public bool IsLocked { get; set; }
    public bool IsHidden { get; set; }
    public bool IsPlottable { get; set; } = true;
    /// <summary>
    /// IsUsed is always true in this stub; AutoCAD reports whether the layer is referenced, and
    /// only after LayerTable.GenerateUsageData.
    /// </summary>
    public bool IsUsed => true;
    public bool ViewportVisibilityDefault { get; set; }
    public ObjectId LinetypeObjectId { get; set; }
    public LineWeight LineWeight { get; set; } = LineWeight.ByLineWeightDefault;
    public Transparency Transparency { get; set; }
    public string Description { get; set; } = "";
    public ObjectId MaterialId { get; set; }
}

public class LinetypeTableRecord : SymbolTableRecord
{
    public string AsciiDescription { get; set; } = "";
    public double PatternLength { get; set; }
    public int NumDashes { get; set; }
    public string Comments { get; set; } = "";
}

public class TextStyleTableRecord : SymbolTableRecord
{
    public string FileName { get; set; } = "";
    public string BigFontFileName { get; set; } = "";
    public double TextSize { get; set; }
    public double XScale { get; set; } = 1;
    public double ObliquingAngle { get; set; }
    /// <summary>
    /// Always false in this stub, whereas AutoCAD gives true for a style that holds a shape file.
    /// </summary>
    public bool IsShapeFile => false;
    public GraphicsInterface.FontDescriptor Font { get; set; }
}

/// <summary>A dimension style: the DIM variables that dimensions read from it.</summary>
public class DimStyleTableRecord : SymbolTableRecord
{
    public double Dimtxt { get; set; } = 2.5;
    public double Dimasz { get; set; } = 2.5;
    public double Dimscale { get; set; } = 1;
    public double Dimexe { get; set; } = 1.25;
    public double Dimexo { get; set; } = 0.625;
    public double Dimgap { get; set; } = 0.625;
    public double Dimdli { get; set; } = 3.75;
    public double Dimlfac { get; set; } = 1;
    public double Dimrnd { get; set; }
    public int Dimdec { get; set; } = 2;
    public int Dimlunit { get; set; } = 2;
    public int Dimtad { get; set; } = 1;
    public int Dimjust { get; set; }
    public int Dimtmove { get; set; }
    public int Dimzin { get; set; } = 8;
    public int Dimatfit { get; set; } = 3;
    public bool Dimtih { get; set; }
    public bool Dimtoh { get; set; }
    public bool Dimtix { get; set; }
    public bool Dimsoxd { get; set; }
    public bool Dimse1 { get; set; }
    public bool Dimse2 { get; set; }
    public bool Dimsd1 { get; set; }
    public bool Dimsd2 { get; set; }
    public bool Dimtofl { get; set; }
    public string Dimpost { get; set; } = "";
    public string Dimblk { get; set; } = "";
    public ObjectId Dimtxsty { get; set; }
    public ObjectId Dimblk1 { get; set; }
    public ObjectId Dimblk2 { get; set; }
    public ObjectId Dimldrblk { get; set; }
    public Color Dimclrd { get; set; } = Color.FromColorIndex(ColorMethod.ByBlock, 0);
    public Color Dimclre { get; set; } = Color.FromColorIndex(ColorMethod.ByBlock, 0);
    public Color Dimclrt { get; set; } = Color.FromColorIndex(ColorMethod.ByBlock, 0);
    public LineWeight Dimlwd { get; set; } = LineWeight.ByBlock;
    public LineWeight Dimlwe { get; set; } = LineWeight.ByBlock;
    public ObjectId GetDimstyleChildId(RXClass dimClass) => ObjectId;
}

public class RegAppTableRecord : SymbolTableRecord { }
public class ViewTableRecord : SymbolTableRecord
{
    public Point2d CenterPoint { get; set; }
    public double Height { get; set; } = 100;
    public double Width { get; set; } = 100;
    public Point3d Target { get; set; }
    public Vector3d ViewDirection { get; set; } = Vector3d.ZAxis;
    public double ViewTwist { get; set; }
    public double LensLength { get; set; } = 50;
    public bool PerspectiveEnabled { get; set; }
}
public class ViewportTableRecord : SymbolTableRecord { }
public class UcsTableRecord : SymbolTableRecord { }

public class DBDictionary : DBObject, IEnumerable<DBDictionaryEntry>
{
    internal List<(string Key, ObjectId Id)> Entries = [];
    public int Count => Entries.Count(e => !e.Id.IsErased);
    public bool Contains(string key) => Entries.Any(e => !e.Id.IsErased && string.Equals(e.Key, key, StringComparison.OrdinalIgnoreCase));
    public bool Contains(ObjectId id) => Entries.Any(e => e.Id == id);
    public ObjectId GetAt(string key) =>
        Entries.FirstOrDefault(e => !e.Id.IsErased && string.Equals(e.Key, key, StringComparison.OrdinalIgnoreCase)).Id is var id && !id.IsNull
            ? id : throw new Runtime.Exception(ErrorStatus.KeyNotFound, $"eKeyNotFound: {key}");
    public ObjectId this[string key] => GetAt(key);
    public ObjectId SetAt(string key, DBObject value)
    {
        var owner = Database ?? throw new Runtime.Exception(ErrorStatus.NotInDatabase);
        owner.TransactionManager.TopTransaction?.Touch(this);
        Entries.RemoveAll(e => string.Equals(e.Key, key, StringComparison.OrdinalIgnoreCase));
        var id = value.handle != 0 ? value.ObjectId : owner.AddObject(value, ObjectId);
        Entries.Add((key, id));
        return id;
    }
    public ObjectId Remove(string key)
    {
        var id = GetAt(key);
        db?.TransactionManager.TopTransaction?.Touch(this);
        Entries.RemoveAll(e => e.Id == id);
        return id;
    }
    public void Remove(ObjectId id) { db?.TransactionManager.TopTransaction?.Touch(this); Entries.RemoveAll(e => e.Id == id); }
    internal string NameOf(ObjectId id) => Entries.FirstOrDefault(e => e.Id == id).Key;
    public string NameAt(ObjectId id) => NameOf(id);
    public IEnumerator<DBDictionaryEntry> GetEnumerator() => Entries.Where(e => !e.Id.IsErased).Select(e => new DBDictionaryEntry(e.Key, e.Id)).ToList().GetEnumerator();
    System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
    protected override void Deepen() { Entries = [.. Entries]; }
}

public struct DBDictionaryEntry
{
    public DBDictionaryEntry(string key, ObjectId value) { Key = key; Value = value; }
    public string Key { get; }
    public ObjectId Value { get; }
    public string m_key => Key;
    public ObjectId m_value => Value;
}

public class Xrecord : DBObject
{
    private ResultBuffer data;
    public ResultBuffer Data { get => data == null ? null : new ResultBuffer(data.AsArray()); set => data = value == null ? null : new ResultBuffer(value.AsArray()); }
    public bool XlateReferences { get; set; } = true;
}

public class TableStyle : DBObject
{
    public string Name { get; set; } = "";
    /// <summary>
    /// The row type is ignored and 2.5 is always returned in this stub; AutoCAD gives the text
    /// height the style sets for that kind of row.
    /// </summary>
    public double TextHeight(RowType rowType) => 2.5;
}

public enum RowType { DataRow = 1, TitleRow = 2, HeaderRow = 4 }

/// <summary>The draw order of a block's entities: the order of its entity list, the last drawn on top.</summary>
public class DrawOrderTable : DBObject
{
    internal ObjectId BlockId;
    /// <summary>
    /// This reorders the block's own entity list, so enumerating the block follows the draw order.
    /// In AutoCAD the draw order is kept in the table itself, and the block's enumeration order
    /// does not change.
    /// </summary>
    private void Move(ObjectIdCollection objectIds, bool toTop)
    {
        var block = (BlockTableRecord)BlockId.Target;
        Database.TransactionManager.TopTransaction?.Touch(block);
        var moved = block.Entities.Where(objectIds.Contains).ToList();
        block.Entities.RemoveAll(objectIds.Contains);
        if (toTop) block.Entities.AddRange(moved); else block.Entities.InsertRange(0, moved);
    }
    public void MoveToTop(ObjectIdCollection objectIds) => Move(objectIds, true);
    public void MoveToBottom(ObjectIdCollection objectIds) => Move(objectIds, false);
}
