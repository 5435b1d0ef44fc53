// Stand-in for AutoCAD's Autodesk.AutoCAD.DatabaseServices: points, texts, attributes and block references.
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.DatabaseServices;

public enum TextHorizontalMode { TextLeft = 0, TextCenter = 1, TextRight = 2, TextAlign = 3, TextMid = 4, TextFit = 5 }
public enum TextVerticalMode { TextBase = 0, TextBottom = 1, TextVerticalMid = 2, TextTop = 3 }
public enum AttachmentPoint
{
    TopLeft = 1, TopCenter = 2, TopRight = 3, MiddleLeft = 4, MiddleCenter = 5, MiddleRight = 6, BottomLeft = 7, BottomCenter = 8, BottomRight = 9,
    BaseLeft = 10, BaseCenter = 11, BaseRight = 12, BaseAlign = 13, BottomAlign = 14, MiddleAlign = 15, TopAlign = 16, BaseFit = 17, BottomFit = 18,
    MiddleFit = 19, TopFit = 20, BaseMid = 21, BottomMid = 22, MiddleMid = 23, TopMid = 24,
}
public enum FlowDirection { LeftToRight = 1, RightToLeft = 2, TopToBottom = 3, BottomToTop = 4, ByStyle = 5 }
public enum LineSpacingStyle { AtLeast = 1, Exactly = 2 }

public class DBPoint : Entity
{
    public DBPoint() { }
    public DBPoint(Point3d position) { Position = position; }
    public Point3d Position { get; set; }
    public Vector3d Normal { get; set; } = Vector3d.ZAxis;
    public double Thickness { get; set; }
    internal override IEnumerable<Point3d> ExtentPoints() => [Position];
    public override void TransformBy(Matrix3d m) => Position = m * Position;
}

public class DBText : Entity
{
    public DBText() { }
    public string TextString { get; set; } = "";
    public Point3d Position { get; set; }
    public Point3d AlignmentPoint { get; set; }
    public double Height { get; set; } = 2.5;
    public double WidthFactor { get; set; } = 1;
    public double Rotation { get; set; }
    public double Oblique { get; set; }
    public double Thickness { get; set; }
    public Vector3d Normal { get; set; } = Vector3d.ZAxis;
    public TextHorizontalMode HorizontalMode { get; set; }
    public TextVerticalMode VerticalMode { get; set; }
    public bool IsMirroredInX { get; set; }
    public bool IsMirroredInY { get; set; }
    public bool IsDefaultAlignment => HorizontalMode == TextHorizontalMode.TextLeft && VerticalMode == TextVerticalMode.TextBase;
    public ObjectId TextStyleId { get; set; }
    public string TextStyleName => TextStyleId.Target is TextStyleTableRecord t ? t.Name : "Standard";
    public AttachmentPoint Justify
    {
        get => (HorizontalMode, VerticalMode) switch
        {
            (TextHorizontalMode.TextLeft, TextVerticalMode.TextBase) => AttachmentPoint.BaseLeft,
            (TextHorizontalMode.TextCenter, TextVerticalMode.TextBase) => AttachmentPoint.BaseCenter,
            (TextHorizontalMode.TextRight, TextVerticalMode.TextBase) => AttachmentPoint.BaseRight,
            (TextHorizontalMode.TextMid, _) => AttachmentPoint.MiddleMid,
            (var h, TextVerticalMode.TextVerticalMid) => AttachmentPoint.MiddleLeft + (int)h,
            (var h, TextVerticalMode.TextTop) => AttachmentPoint.TopLeft + (int)h,
            (var h, TextVerticalMode.TextBottom) => AttachmentPoint.BottomLeft + (int)h,
            _ => AttachmentPoint.BaseLeft,
        };
        set
        {
            (HorizontalMode, VerticalMode) = value switch
            {
                AttachmentPoint.TopLeft or AttachmentPoint.TopCenter or AttachmentPoint.TopRight => ((TextHorizontalMode)(value - AttachmentPoint.TopLeft), TextVerticalMode.TextTop),
                AttachmentPoint.MiddleLeft or AttachmentPoint.MiddleCenter or AttachmentPoint.MiddleRight => ((TextHorizontalMode)(value - AttachmentPoint.MiddleLeft), TextVerticalMode.TextVerticalMid),
                AttachmentPoint.BottomLeft or AttachmentPoint.BottomCenter or AttachmentPoint.BottomRight => ((TextHorizontalMode)(value - AttachmentPoint.BottomLeft), TextVerticalMode.TextBottom),
                AttachmentPoint.BaseCenter => (TextHorizontalMode.TextCenter, TextVerticalMode.TextBase),
                AttachmentPoint.BaseRight => (TextHorizontalMode.TextRight, TextVerticalMode.TextBase),
                AttachmentPoint.MiddleMid or AttachmentPoint.BaseMid => (TextHorizontalMode.TextMid, TextVerticalMode.TextBase),
                AttachmentPoint.BaseAlign => (TextHorizontalMode.TextAlign, TextVerticalMode.TextBase),
                AttachmentPoint.BaseFit => (TextHorizontalMode.TextFit, TextVerticalMode.TextBase),
                _ => (TextHorizontalMode.TextLeft, TextVerticalMode.TextBase),
            };
        }
    }
    /// <summary>Puts Position where the justification and AlignmentPoint place the text.</summary>
    public void AdjustAlignment(Database db)
    {
        if (IsDefaultAlignment) return;
        // The db argument is not read in this stub, and the offsets come from the estimated
        // TextWidth and Height instead of font metrics as in AutoCAD.
        double w = TextWidth, dx = HorizontalMode switch { TextHorizontalMode.TextCenter or TextHorizontalMode.TextMid => -w / 2, TextHorizontalMode.TextRight => -w, _ => 0 };
        double dy = VerticalMode switch { TextVerticalMode.TextVerticalMid => -Height / 2, TextVerticalMode.TextTop => -Height, _ => 0 };
        if (HorizontalMode == TextHorizontalMode.TextMid) dy = -Height / 2;
        Position = AlignmentPoint + new Vector3d(dx, dy, 0).RotateBy(Rotation, Vector3d.ZAxis);
    }
    /// <summary>
    /// Width is estimated as 0.8 times Height times WidthFactor per character, counting at least
    /// one character, where AutoCAD measures the glyphs of the text style's font; for example,
    /// "ABC" at height 2.5 gives 6.
    /// </summary>
    internal double TextWidth => Height * WidthFactor * 0.8 * Math.Max(1, TextString.Length);
    internal override IEnumerable<Point3d> ExtentPoints()
    {
        var x = new Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0); var y = new Vector3d(-x.Y, x.X, 0);
        return [Position, Position + x * TextWidth, Position + y * Height, Position + x * TextWidth + y * Height];
    }
    public override void TransformBy(Matrix3d m)
    {
        var dir = m * new Vector3d(Math.Cos(Rotation), Math.Sin(Rotation), 0);
        Height *= m.GetScale(); Position = m * Position; AlignmentPoint = m * AlignmentPoint; Rotation = new Vector2d(dir.X, dir.Y).Angle;
    }
    public override void Explode(DBObjectCollection entitySet) => entitySet.Add((DBObject)Clone());
}

public class MText : Entity
{
    public string Contents { get; set; } = "";
    /// <summary>The contents without MText format codes.</summary>
    public string Text => System.Text.RegularExpressions.Regex.Replace(
        System.Text.RegularExpressions.Regex.Replace(Contents.Replace("\\P", "\n"), @"\\[A-Za-z][^;\\{}]*;", ""), @"[{}]", "");
    public Point3d Location { get; set; }
    public double TextHeight { get; set; } = 2.5;
    public double Width { get; set; }
    public double Height { get; set; }
    public double Rotation { get; set; }
    public Vector3d Normal { get; set; } = Vector3d.ZAxis;
    public Vector3d Direction { get => new(Math.Cos(Rotation), Math.Sin(Rotation), 0); set => Rotation = new Vector2d(value.X, value.Y).Angle; }
    public AttachmentPoint Attachment { get; set; } = AttachmentPoint.TopLeft;
    public FlowDirection FlowDirection { get; set; } = FlowDirection.LeftToRight;
    public ObjectId TextStyleId { get; set; }
    public bool BackgroundFill { get; set; }
    public bool UseBackgroundColor { get; set; }
    public Colors.Color BackgroundFillColor { get; set; }
    public double BackgroundScaleFactor { get; set; } = 1.5;
    public double LineSpacingFactor { get; set; } = 1;
    public LineSpacingStyle LineSpacingStyle { get; set; } = LineSpacingStyle.AtLeast;
    /// <summary>
    /// Only Attachment changes in this stub, while AutoCAD's method also moves Location so that the
    /// text stays where it is shown.
    /// </summary>
    public void SetAttachmentMovingLocation(AttachmentPoint value) => Attachment = value;
    private string[] Lines => Text.Split('\n');
    /// <summary>The height the text shows at: the last \H code's (\H5; or, times TextHeight, \H2x;), else TextHeight.</summary>
    internal double ShownHeight => System.Text.RegularExpressions.Regex.Matches(Contents, @"\\H([0-9.]+)(x?);").Cast<System.Text.RegularExpressions.Match>().LastOrDefault() is { } m
        && double.TryParse(m.Groups[1].Value, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, out var h) ? (m.Groups[2].Value == "x" ? h * TextHeight : h) : TextHeight;
    /// <summary>
    /// Both sizes are estimates: the height comes from the line count and the width from the
    /// longest line (two lines at ShownHeight 2.5 give a height of 2 × 2.5 × 1.667 = 8.335).
    /// AutoCAD measures the laid-out text instead, and Width does not wrap lines in this stub.
    /// </summary>
    public double ActualHeight => Lines.Length * ShownHeight * 1.667 * LineSpacingFactor;
    public double ActualWidth => Width > 0 ? Width : Lines.Max(l => l.Length) * ShownHeight * 0.8;
    internal override IEnumerable<Point3d> ExtentPoints()
    {
        double w = ActualWidth, h = ActualHeight;
        int a = (int)Attachment - 1; double dx = a % 3 == 1 ? -w / 2 : a % 3 == 2 ? -w : 0, dy = a / 3 == 0 ? -h : a / 3 == 1 ? -h / 2 : 0;
        var x = Direction; var y = new Vector3d(-x.Y, x.X, 0); var o = Location + x * dx + y * dy;
        return [o, o + x * w, o + y * h, o + x * w + y * h];
    }
    public override void TransformBy(Matrix3d m)
    {
        var dir = m * Direction; double s = m.GetScale();
        TextHeight *= s; Width *= s; Location = m * Location; Rotation = new Vector2d(dir.X, dir.Y).Angle;
    }
    public override void Explode(DBObjectCollection entitySet)
    {
        double y = 0;
        foreach (var line in Lines) { entitySet.Add(new DBText { TextString = line, Height = TextHeight, Position = Location - new Vector3d(0, y + TextHeight, 0), Rotation = Rotation }); y += TextHeight * 1.667; }
    }
    /// <summary>
    /// The callback is never called in this stub, unlike AutoCAD, which passes it each fragment of
    /// the text.
    /// </summary>
    public void ExplodeFragments(MTextFragmentCallback callback) { }
}

public delegate MTextFragmentCallbackStatus MTextFragmentCallback(MTextFragment fragment, object userData);
public enum MTextFragmentCallbackStatus { Continue = 1, Terminate = 0 }
public class MTextFragment { public string Text { get; set; } }

public class AttributeDefinition : DBText
{
    public AttributeDefinition() { }
    public AttributeDefinition(Point3d position, string text, string tag, string prompt, ObjectId style) { Position = position; TextString = text; Tag = tag; Prompt = prompt; TextStyleId = style; }
    public string Tag { get; set; } = "";
    public string Prompt { get; set; } = "";
    public bool Constant { get; set; }
    public bool Invisible { get; set; }
    public bool Verifiable { get; set; }
    public bool Preset { get; set; }
    public bool LockPositionInBlock { get; set; }
    public bool IsMTextAttributeDefinition { get; set; }
    public int FieldLength { get; set; }
}

public class AttributeReference : DBText
{
    public AttributeReference() { }
    public AttributeReference(Point3d position, string text, string tag, ObjectId style) { Position = position; TextString = text; Tag = tag; TextStyleId = style; }
    public string Tag { get; set; } = "";
    public bool Invisible { get; set; }
    public bool IsConstant { get; set; }
    public bool LockPositionInBlock { get; set; }
    public bool IsMTextAttribute { get; set; }
    public int FieldLength { get; set; }
    /// <summary>Takes the definition's properties, placed by the block reference's transform.</summary>
    public void SetAttributeFromBlock(AttributeDefinition definition, Matrix3d blockTransform)
    {
        SetPropertiesFrom(definition);
        Tag = definition.Tag; TextString = definition.TextString; Invisible = definition.Invisible; IsConstant = definition.Constant;
        Height = definition.Height; WidthFactor = definition.WidthFactor; Rotation = definition.Rotation; TextStyleId = definition.TextStyleId;
        HorizontalMode = definition.HorizontalMode; VerticalMode = definition.VerticalMode;
        Position = definition.Position; AlignmentPoint = definition.AlignmentPoint;
        TransformBy(blockTransform);
    }
    /// <summary>
    /// Both methods do nothing in this stub, whereas AutoCAD applies the block transform to the
    /// attribute and refreshes a multiline attribute's text.
    /// </summary>
    public void SetAttributeFromBlock(Matrix3d blockTransform) { }
    public void UpdateMTextAttribute() { }
}

public class AttributeCollection : IEnumerable<ObjectId>
{
    private readonly BlockReference owner;
    internal AttributeCollection(BlockReference owner) { this.owner = owner; }
    public int Count => owner.Attributes.Count(a => !a.IsErased);
    public ObjectId this[int index] => owner.Attributes.Where(a => !a.IsErased).ElementAt(index);
    public ObjectId AppendAttribute(AttributeReference attribute)
    {
        var db = owner.Database ?? throw new Runtime.Exception(ErrorStatus.NotInDatabase, "eNotInDatabase: append the block reference first");
        db.TransactionManager.TopTransaction?.Touch(owner);
        var id = db.AddObject(attribute, owner.ObjectId);
        owner.Attributes.Add(id);
        return id;
    }
    public IEnumerator<ObjectId> GetEnumerator() => owner.Attributes.Where(a => !a.IsErased).ToList().GetEnumerator();
    System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
}

public class BlockReference : Entity
{
    internal List<ObjectId> Attributes = [];
    internal List<AttributeReference> pendingAttributes;
    private ObjectId block;
    public BlockReference(Point3d position, ObjectId blockTableRecord) { Position = position; block = blockTableRecord; }
    public Point3d Position { get; set; }
    public double Rotation { get; set; }
    public Scale3d ScaleFactors { get; set; } = new(1);
    public Vector3d Normal { get; set; } = Vector3d.ZAxis;
    public ObjectId BlockTableRecord { get => block; set => block = value; }
    /// <summary>
    /// DynamicBlockTableRecord gives the referenced record itself, and AnonymousBlockTableRecord
    /// always gives ObjectId.Null in this stub. In AutoCAD, a dynamic reference whose properties
    /// differ from its definition refers to an anonymous block, and these two properties then give
    /// different records.
    /// </summary>
    public ObjectId DynamicBlockTableRecord => block;
    public ObjectId AnonymousBlockTableRecord => ObjectId.Null;
    public bool IsDynamicBlock => block.Target is BlockTableRecord { IsDynamicBlock: true };
    public string Name => block.Target is BlockTableRecord b ? b.Name : "";
    public AttributeCollection AttributeCollection => new(this);
    private DynamicBlockReferencePropertyCollection dynamicProperties;
    /// <summary>The reference's own values of its block's parameters, starting from the block's.</summary>
    public DynamicBlockReferencePropertyCollection DynamicBlockReferencePropertyCollection => dynamicProperties ??=
        new((block.Target as BlockTableRecord)?.Parameters.Select(p => new DynamicBlockReferenceProperty { PropertyName = p.Key, Value = p.Value }) ?? []);
    public Matrix3d BlockTransform
    {
        get
        {
            var origin = block.Target is BlockTableRecord b ? b.Origin : Point3d.Origin;
            var s = ScaleFactors;
            var scale = new Matrix3d([s.X, 0, 0, 0, 0, s.Y, 0, 0, 0, 0, s.Z, 0, 0, 0, 0, 1]);
            return Matrix3d.Displacement(Position.GetAsVector()) * Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Point3d.Origin) * scale * Matrix3d.Displacement(-origin.GetAsVector());
        }
        set
        {
            var o = value * Point3d.Origin; var x = value * Vector3d.XAxis; var y = value * Vector3d.YAxis;
            bool mirrored = x.CrossProduct(y).Z < 0;
            Position = o; Rotation = new Vector2d(x.X, x.Y).Angle; ScaleFactors = new Scale3d(x.Length, mirrored ? -y.Length : y.Length, (value * Vector3d.ZAxis).Length);
        }
    }
    /// <summary>The block's entities, placed by this reference.</summary>
    internal IEnumerable<Entity> Placed()
    {
        if (block.Target is not BlockTableRecord b) yield break;
        var m = BlockTransform;
        foreach (var id in b)
            if (id.Target is Entity e && e is not AttributeDefinition) yield return e.GetTransformedCopy(m);
    }
    internal override IEnumerable<Point3d> ExtentPoints()
    {
        var pts = Placed().SelectMany(e => e.ExtentPoints())
            .Concat(Attributes.Where(a => !a.IsErased && a.Target is AttributeReference r && !r.Invisible && r.TextString != "").SelectMany(a => ((Entity)a.Target).ExtentPoints())).ToList();
        return pts.Count > 0 ? pts : [Position];
    }
    /// <summary>
    /// Both overloads give GeometricExtents in this stub, and the parent transform is ignored.
    /// </summary>
    public Extents3d GeometryExtentsBestFit() => GeometricExtents;
    public Extents3d GeometryExtentsBestFit(Matrix3d parentXform) => GeometricExtents;
    public override void TransformBy(Matrix3d m)
    {
        BlockTransform = m * BlockTransform;
        foreach (var a in Attributes) if (a.Target is AttributeReference r) r.TransformBy(m);
    }
    public override void Erase(bool erasing)
    {
        base.Erase(erasing);
        foreach (var a in Attributes) a.Target?.Erase(erasing);
    }
    public override void Explode(DBObjectCollection entitySet) { foreach (var e in Placed()) entitySet.Add(e); }
    public void ExplodeToOwnerSpace()
    {
        if (OwnerId.Target is not BlockTableRecord owner) return;
        foreach (var e in Placed()) owner.AppendEntity(e);
    }
    /// <summary>
    /// ResetBlock and both ConvertToStaticBlock overloads have empty bodies in this stub.
    /// </summary>
    public void ResetBlock() { }
    public void ConvertToStaticBlock() { }
    public void ConvertToStaticBlock(string newBlockName) { }
    public Matrix3d BlockUnit => Matrix3d.Identity;
    protected override void Deepen() { Attributes = [.. Attributes]; dynamicProperties = dynamicProperties == null ? null : new(dynamicProperties.Select(p => new DynamicBlockReferenceProperty { PropertyName = p.PropertyName, Value = p.Value })); }
}

public class DynamicBlockReferenceProperty
{
    public string PropertyName { get; set; } = "";
    public object Value { get; set; }
    public bool ReadOnly { get; set; }
    public bool Show { get; set; } = true;
    public string Description { get; set; } = "";
    public short UnitsType { get; set; }
    /// <summary>
    /// Gives no values in this stub, for any property.
    /// </summary>
    public object[] GetAllowedValues() => [];
}

public class DynamicBlockReferencePropertyCollection : List<DynamicBlockReferenceProperty>
{
    public DynamicBlockReferencePropertyCollection() { }
    internal DynamicBlockReferencePropertyCollection(IEnumerable<DynamicBlockReferenceProperty> properties) : base(properties) { }
}
