// Stand-in for AutoCAD's Autodesk.AutoCAD.GraphicsInterface: what jigs and transients draw with. The host
// records what is drawn (it has no screen): jigs' previews are kept as entities that PNGOUT can show.
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.GraphicsInterface;

public abstract class Drawable : RXObject
{
    public virtual ObjectId Id => ObjectId.Null;
    public virtual bool IsPersistent => false;
    public virtual bool WorldDraw(WorldDraw wd) => true;
    public virtual void ViewportDraw(ViewportDraw vd) { }
}

public class WorldDraw
{
    internal WorldDraw() { Geometry = new WorldGeometry(this); }
    public WorldGeometry Geometry { get; }
    public SubEntityTraits SubEntityTraits { get; } = new();
    public bool RegenAbort => false;
    public RegenType RegenType => RegenType.StandardDisplay;
    /// <summary>
    /// Gives a fixed 0.01 whatever the type and point, where AutoCAD derives the deviation from the
    /// current view.
    /// </summary>
    public double Deviation(DeviationType type, Point3d point) => 0.01;
    /// <summary>Entities drawn so far (the host's record of a preview).</summary>
    internal readonly List<Entity> Drawn = [];
}

public class ViewportDraw : WorldDraw { }

public enum RegenType { StandardDisplay = 2, HideOrShadeCommand = 3, RenderCommand = 4 }
public enum DeviationType { MaxDevForCircle = 0, MaxDevForCurve = 1 }
public enum FillType { FillAlways = 1, FillNever = 2 }

public class SubEntityTraits
{
    public short Color { get; set; } = 256;
    public Colors.EntityColor TrueColor { get; set; }
    public LineWeight LineWeight { get; set; }
    public FillType FillType { get; set; } = FillType.FillNever;
    public ObjectId Layer { get; set; }
    public ObjectId LineType { get; set; }
    public double LineTypeScale { get; set; } = 1;
    public Colors.Transparency Transparency { get; set; }
    public int SelectionMarker { get; set; }
}

public class WorldGeometry
{
    private readonly WorldDraw owner;
    internal WorldGeometry(WorldDraw owner) { this.owner = owner; }
    private bool Add(Entity e) { owner.Drawn.Add(e); return true; }
    public bool Draw(Drawable value) => value is Entity e ? Add(e) : value.WorldDraw(owner);
    public bool WorldLine(Point3d startPoint, Point3d endPoint) => Add(new Line(startPoint, endPoint));
    public bool Polyline(Point3dCollection points, Vector3d normal, IntPtr subEntMarker) => Add(new Polyline3d(Poly3dType.SimplePoly, points, false));
    public bool Polyline(DatabaseServices.Polyline value, int fromIndex, int segments) => Add(value);
    public bool Polygon(Point3dCollection points) => Add(new Polyline3d(Poly3dType.SimplePoly, points, true));
    public bool Circle(Point3d center, double radius, Vector3d normal) => Add(new Circle(center, normal, radius));
    /// <summary>
    /// The normal and arc type are ignored, and the start angle comes from the start vector's X and
    /// Y only, so the arc is recorded in the XY plane.
    /// </summary>
    public bool CircularArc(Point3d center, double radius, Vector3d normal, Vector3d startVector, double sweepAngle, ArcType arcType) =>
        Add(new Arc(center, radius, new Vector2d(startVector.X, startVector.Y).Angle, new Vector2d(startVector.X, startVector.Y).Angle + sweepAngle));
    public bool Text(Point3d position, Vector3d normal, Vector3d direction, double height, double width, double oblique, string message) =>
        Add(new DBText { Position = position, Height = height, TextString = message, Rotation = new Vector2d(direction.X, direction.Y).Angle });
    public bool Text(Point3d position, Vector3d normal, Vector3d direction, string message, bool raw, TextStyle textStyle) =>
        Add(new DBText { Position = position, Height = textStyle?.TextSize ?? 2.5, TextString = message, Rotation = new Vector2d(direction.X, direction.Y).Angle });
    /// <summary>
    /// Both calls do nothing here, so primitives drawn after a push are recorded untransformed,
    /// unlike AutoCAD, which applies the pushed matrix.
    /// </summary>
    public void PushModelTransform(Matrix3d matrix) { }
    public void PopModelTransform() { }
}

public enum ArcType { ArcSimple = 0, ArcSector = 1, ArcChord = 2 }

public class TextStyle
{
    public double TextSize { get; set; } = 2.5;
    public double XScale { get; set; } = 1;
    public FontDescriptor Font { get; set; }
    public void FromTextStyleTableRecord(ObjectId id) { }
}

public struct FontDescriptor
{
    public FontDescriptor(string typeFace, bool bold, bool italic, int characterSet, int pitchAndFamily) { TypeFace = typeFace; Bold = bold; Italic = italic; CharacterSet = characterSet; PitchAndFamily = pitchAndFamily; }
    public string TypeFace { get; }
    public bool Bold { get; }
    public bool Italic { get; }
    public int CharacterSet { get; }
    public int PitchAndFamily { get; }
}

public enum TransientDrawingMode { DirectShortTerm = 0, Highlight = 1, DirectTopmost = 2, Main = 3, Sprite = 4, Contrast = 5 }

/// <summary>Keeps the transient graphics that commands add (shown by nothing, kept for the command's own erase).</summary>
public class TransientManager
{
    private static readonly TransientManager current = new();
    public static TransientManager CurrentTransientManager => current;
    internal readonly List<Drawable> Transients = [];
    public bool AddTransient(Drawable drawable, TransientDrawingMode mode, int subDrawingMode, IntegerCollection viewportNumbers) { Transients.Add(drawable); return true; }
    public bool EraseTransient(Drawable drawable, IntegerCollection viewportNumbers) => Transients.Remove(drawable);
    public void UpdateTransient(Drawable drawable, IntegerCollection viewportNumbers) { }
    /// <summary>
    /// Clears every transient whatever the mode, where AutoCAD erases only those added with the
    /// given mode.
    /// </summary>
    public void EraseTransients(TransientDrawingMode mode, int subDrawingMode, IntegerCollection viewportNumbers) => Transients.Clear();
}
