// Stand-in for AutoCAD's Autodesk.AutoCAD.EditorInput.Editor: every prompt prints its message and takes the
// next line of the host's command input as the answer (see Host/Session.cs).
using System.Globalization;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.Host;
using NetTopologySuite.Geometries;

namespace Autodesk.AutoCAD.EditorInput;

public delegate void PointMonitorEventHandler(object sender, PointMonitorEventArgs e);
public class PointMonitorEventArgs : EventArgs
{
    public InputPointContext Context { get; } = new();
    /// <summary>
    /// Does nothing in this stub, so no tooltip text is kept.
    /// </summary>
    public void AppendToolTipText(string value) { }
}
public class InputPointContext
{
    public Point3d ComputedPoint { get; internal set; }
    public Point3d RawPoint { get; internal set; }
    /// <summary>
    /// Always empty in this stub, whereas AutoCAD lists the entities under the cursor.
    /// </summary>
    public FullSubentityPath[] GetPickedEntities() => [];
}

public class Editor
{
    private readonly Document document;
    internal Editor(Document document) { this.document = document; }
    public Document Document => document;
    private Database Db => document.Database;
    public Matrix3d CurrentUserCoordinateSystem { get; set; } = Matrix3d.Identity;
    /// <summary>
    /// These are fixed values in this stub: the editor always reports itself quiescent and never
    /// dragging.
    /// </summary>
    public bool IsQuiescent => true;
    public bool IsDragging => false;
    /// <summary>
    /// Within this class only RaisePointMonitor raises PointMonitor, with an unfilled context, and
    /// nothing raises EnteringQuiescentState. AutoCAD, by contrast, raises these as the cursor
    /// moves and as the editor goes idle.
    /// </summary>
    public event PointMonitorEventHandler PointMonitor;
    public event EventHandler EnteringQuiescentState;
    internal ObjectId[] Implied = [];

    public void WriteMessage(string message, params object[] parameter) =>
        Session.Out.Write(parameter is { Length: > 0 } ? string.Format(CultureInfo.InvariantCulture, message, parameter) : message);
    /// <summary>
    /// These four view updates have empty bodies in this stub.
    /// </summary>
    public void Regen() { }
    public void UpdateScreen() { }
    public void UpdateTiledViewportsFromDatabase() { }
    public void UpdateTiledViewportsInDatabase() { }
    private int forcedPick;
    /// <summary>Forced picking is counted: each On adds one, each Off takes one away; both give the count.</summary>
    public int TurnForcedPickOn() => ++forcedPick;
    public int TurnForcedPickOff() => forcedPick = Math.Max(0, forcedPick - 1);
    /// <summary>
    /// Empty body in this stub.
    /// </summary>
    public void SwitchToModelSpace() { }
    public ViewTableRecord GetCurrentView() => (ViewTableRecord)Session.View.Clone();
    public void SetCurrentView(ViewTableRecord value) => Session.View = (ViewTableRecord)value.Clone();
    /// <summary>
    /// Screen and world coordinates are treated as equal in this stub. Both conversions copy X and
    /// Y (truncating to int toward the screen) and ignore the view and viewportNumber, whereas
    /// AutoCAD converts through the viewport's view.
    /// </summary>
    public Point3d PointToWorld(System.Drawing.Point pt) => new(pt.X, pt.Y, 0);
    public System.Drawing.Point PointToScreen(Point3d pt, int viewportNumber) => new((int)pt.X, (int)pt.Y);

    // ---- answers ----
    /// <summary>The status an answer ends the prompt with, or null when it is a value.</summary>
    internal static PromptStatus? Answer(string a) => a == null || a.Equals("*Cancel*", StringComparison.OrdinalIgnoreCase) ? PromptStatus.Cancel : a.Length == 0 ? PromptStatus.None : null;
    internal static bool TryPoint(string a, out Point3d p)
    {
        p = default;
        var parts = a.Split(',');
        if (parts.Length is < 2 or > 3) return false;
        var v = new double[3];
        for (int i = 0; i < parts.Length; i++) if (!double.TryParse(parts[i].Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, out v[i])) return false;
        p = new Point3d(v[0], v[1], v[2]);
        return true;
    }
    internal static PromptPointResult PointAnswer(string a, KeywordCollection keywords, Point3d? basePoint, bool jig)
    {
        if (Answer(a) is PromptStatus s) return new PromptPointResult(s, default);
        if (keywords.Match(a) is Keyword k) return new PromptPointResult(PromptStatus.Keyword, default, k.GlobalName);
        if (a.StartsWith("@") && TryPoint(a.Substring(1), out var rel)) return new PromptPointResult(PromptStatus.OK, (basePoint ?? Session.LastPoint) + rel.GetAsVector());
        if (TryPoint(a, out var p)) return new PromptPointResult(PromptStatus.OK, p);
        return new PromptPointResult(jig ? PromptStatus.Other : PromptStatus.Error, default, a);
    }
    internal static PromptDoubleResult DoubleAnswer(string a, KeywordCollection keywords, Point3d? basePoint, bool angle)
    {
        if (Answer(a) is PromptStatus s) return new PromptDoubleResult(s, 0);
        if (keywords.Match(a) is Keyword k) return new PromptDoubleResult(PromptStatus.Keyword, 0, k.GlobalName);
        if (double.TryParse(a, NumberStyles.Float, CultureInfo.InvariantCulture, out var d)) return new PromptDoubleResult(PromptStatus.OK, angle ? d * Math.PI / 180 : d);
        if (basePoint is Point3d b && TryPoint(a, out var p)) return new PromptDoubleResult(PromptStatus.OK, angle ? new Vector2d(p.X - b.X, p.Y - b.Y).Angle : b.DistanceTo(p));
        return new PromptDoubleResult(PromptStatus.Error, 0, a);
    }
    /// <summary>Asks until the answer is valid for the prompt (as AutoCAD re-prompts on invalid input).</summary>
    private static T Ask<T>(string message, Func<string, T> parse, Func<T, bool> valid, string invalid) where T : class
    {
        while (true)
        {
            var r = parse(Session.Ask(message));
            if (valid(r)) return r;
            Session.Out.WriteLine(invalid);
        }
    }

    public PromptPointResult GetPoint(string message) => GetPoint(new PromptPointOptions(message));
    public PromptPointResult GetPoint(PromptPointOptions options)
    {
        var r = Ask(options.FullMessage, a => PointAnswer(a, options.Keywords, options.UseBasePoint ? options.BasePoint : null, false),
            r => r.Status != PromptStatus.Error || options.AllowArbitraryInput, "Invalid point.");
        if (r.Status == PromptStatus.OK) Session.LastPoint = r.Value;
        return r;
    }
    public PromptPointResult GetCorner(string message, Point3d basePoint) => GetCorner(new PromptCornerOptions(message, basePoint));
    public PromptPointResult GetCorner(PromptCornerOptions options) =>
        Ask(options.FullMessage, a => PointAnswer(a, options.Keywords, options.BasePoint, false), r => r.Status != PromptStatus.Error, "Invalid point.");
    public PromptDoubleResult GetDouble(string message) => GetDouble(new PromptDoubleOptions(message));
    public PromptDoubleResult GetDouble(PromptDoubleOptions options) => Number(options, options.DefaultValue, options.UseDefaultValue, null, false);
    public PromptDoubleResult GetDistance(string message) => GetDistance(new PromptDistanceOptions(message));
    public PromptDoubleResult GetDistance(PromptDistanceOptions options) => Number(options, options.DefaultValue, options.UseDefaultValue, options.UseBasePoint ? options.BasePoint : Session.LastPoint, false);
    public PromptDoubleResult GetAngle(PromptAngleOptions options) => Number(options, options.DefaultValue, options.UseDefaultValue, options.UseBasePoint ? options.BasePoint : null, true);
    private static PromptDoubleResult Number(PromptNumericalOptions o, double fallback, bool useDefault, Point3d? basePoint, bool angle)
    {
        string msg = useDefault ? $"{o.FullMessage.TrimEnd(':', ' ')} <{fallback.ToString(CultureInfo.InvariantCulture)}>: " : o.FullMessage;
        return Ask(msg, a =>
        {
            if (a == "" && useDefault) return new PromptDoubleResult(PromptStatus.OK, fallback);
            return DoubleAnswer(a, o.Keywords, basePoint, angle);
        }, r => r.Status == PromptStatus.Error ? o.AllowArbitraryInput : r.Status != PromptStatus.OK || ((o.AllowZero || r.Value != 0) && (o.AllowNegative || r.Value >= 0)),
        "Requires a valid number.");
    }
    public PromptIntegerResult GetInteger(string message) => GetInteger(new PromptIntegerOptions(message));
    public PromptIntegerResult GetInteger(PromptIntegerOptions o)
    {
        string msg = o.UseDefaultValue ? $"{o.FullMessage.TrimEnd(':', ' ')} <{o.DefaultValue}>: " : o.FullMessage;
        return Ask(msg, a =>
        {
            if (Answer(a) is PromptStatus s) return a == "" && o.UseDefaultValue ? new PromptIntegerResult(PromptStatus.OK, o.DefaultValue) : new PromptIntegerResult(s, 0);
            if (o.Keywords.Match(a) is Keyword k) return new PromptIntegerResult(PromptStatus.Keyword, 0, k.GlobalName);
            return int.TryParse(a, out var i) ? new PromptIntegerResult(PromptStatus.OK, i) : new PromptIntegerResult(PromptStatus.Error, 0, a);
        }, r => r.Status != PromptStatus.Error && (r.Status != PromptStatus.OK || (r.Value >= o.LowerLimit && r.Value <= o.UpperLimit && (o.AllowZero || r.Value != 0) && (o.AllowNegative || r.Value >= 0))),
        "Requires an integer value.");
    }
    public PromptResult GetString(string message) => GetString(new PromptStringOptions(message));
    public PromptResult GetString(PromptStringOptions options)
    {
        var a = Session.Ask(options.FullMessage);
        if (a == null || a.Equals("*Cancel*", StringComparison.OrdinalIgnoreCase)) return new PromptResult(PromptStatus.Cancel);
        if (a == "" && options.UseDefaultValue) a = options.DefaultValue;
        if (!options.AllowSpaces && a.Contains(' ')) a = a.Substring(0, a.IndexOf(' '));
        return new PromptResult(PromptStatus.OK, a);
    }
    public PromptResult GetKeywords(string message, params string[] globalKeywords)
    {
        var o = new PromptKeywordOptions(message);
        foreach (var k in globalKeywords) o.Keywords.Add(k);
        return GetKeywords(o);
    }
    public PromptResult GetKeywords(PromptKeywordOptions options) => Ask(options.FullMessage + (options.Keywords.Default is { Length: > 0 } d ? $"<{d}> " : ""), a =>
    {
        if (a == "" && options.Keywords.Default is { Length: > 0 } def) return new PromptResult(PromptStatus.OK, def);
        if (Answer(a) is PromptStatus s) return new PromptResult(s);
        if (options.Keywords.Match(a) is Keyword k) return new PromptResult(PromptStatus.OK, k.GlobalName);
        return new PromptResult(PromptStatus.Error, a);
    }, r => r.Status != PromptStatus.Error || options.AllowArbitraryInput, "Invalid option keyword.");

    // ---- entities ----
    public PromptEntityResult GetEntity(string message) => GetEntity(new PromptEntityOptions(message));
    public PromptEntityResult GetEntity(PromptEntityOptions options)
    {
        while (true)
        {
            var a = Session.Ask(options.FullMessage);
            if (Answer(a) is PromptStatus s) return new PromptEntityResult(s, ObjectId.Null, default);
            if (options.Keywords.Match(a) is Keyword k) return new PromptEntityResult(PromptStatus.Keyword, ObjectId.Null, default, k.GlobalName);
            var (id, pick) = Pick(a);
            if (id.IsNull) { Session.Out.WriteLine("Nothing selected."); continue; }
            if (!options.Accepts(id.Target)) { Session.Out.WriteLine(options.RejectMessage is { Length: > 0 } m ? m : "Invalid selection."); continue; }
            if (!options.AllowObjectOnLockedLayer && id.Target is Entity e && e.LayerId.Target is LayerTableRecord l && l.IsLocked) { Session.Out.WriteLine("On locked layer."); continue; }
            return new PromptEntityResult(PromptStatus.OK, id, pick);
        }
    }
    public PromptNestedEntityResult GetNestedEntity(string message) => GetNestedEntity(new PromptNestedEntityOptions(message));
    public PromptNestedEntityResult GetNestedEntity(PromptNestedEntityOptions options)
    {
        while (true)
        {
            var a = options.UseNonInteractivePickPoint ? $"{options.NonInteractivePickPoint.X.ToString(CultureInfo.InvariantCulture)},{options.NonInteractivePickPoint.Y.ToString(CultureInfo.InvariantCulture)}" : Session.Ask(options.FullMessage);
            if (Answer(a) is PromptStatus s) return new PromptNestedEntityResult(s, ObjectId.Null, default, [], Matrix3d.Identity);
            if (options.Keywords.Match(a) is Keyword k) return new PromptNestedEntityResult(PromptStatus.Keyword, ObjectId.Null, default, [], Matrix3d.Identity, k.GlobalName);
            var (id, pick) = Pick(a);
            if (id.IsNull) { Session.Out.WriteLine("Nothing selected."); if (options.UseNonInteractivePickPoint) return new PromptNestedEntityResult(PromptStatus.Error, id, pick, [], Matrix3d.Identity); continue; }
            var containers = new List<ObjectId>(); var transform = Matrix3d.Identity;
            while (id.Target is BlockReference br && br.BlockTableRecord.Target is BlockTableRecord btr)
            {
                var local = br.BlockTransform.Inverse() * transform.Inverse() * pick;
                var inner = Nearest(btr.Cast<ObjectId>().Where(i => i.Target is Entity and not AttributeDefinition), local, br.BlockTransform.GetScale());
                if (inner.IsNull) break;
                containers.Insert(0, id); transform = transform * br.BlockTransform; id = inner;
            }
            return new PromptNestedEntityResult(PromptStatus.OK, id, pick, [.. containers], transform);
        }
    }
    /// <summary>An answer naming an entity: its handle, or a point on it.</summary>
    internal (ObjectId, Point3d) Pick(string a)
    {
        if (TryPoint(a, out var p)) return (Nearest(Selectable(), p, 1), p);
        try
        {
            var id = Db.GetObjectId(false, Handle.Parse(a.Trim()), 0);
            var at = id.Target is Entity e && e.Bounds is Extents3d b ? b.MinPoint + (b.MaxPoint - b.MinPoint) * 0.5 : default;
            if (id.Target is Curve c) at = c.GetClosestPointTo(at, false);
            return (id.IsErased ? ObjectId.Null : id, at);
        }
        catch (System.Exception) { return (ObjectId.Null, default); }
    }
    /// <summary>The entity nearest a point, within the pick box (1/100 of the drawing's size, at least 1e-3).</summary>
    private ObjectId Nearest(IEnumerable<ObjectId> ids, Point3d p, double scale)
    {
        var ext = Db.Extmax - Db.Extmin;
        double box = Math.Max(1e-3, ext.Length / 100 / Math.Max(scale, 1e-9));
        ObjectId best = ObjectId.Null; double bd = box;
        foreach (var id in ids)
        {
            double d = Distance((Entity)id.Target, p);
            if (d <= bd) { bd = d; best = id; }
        }
        return best;
    }
    internal static double Distance(Entity e, Point3d p)
    {
        var shape = Shapes.Of(e);
        var pt = new NetTopologySuite.Geometries.Point(p.X, p.Y);
        return shape == null ? double.MaxValue : shape.Distance(pt);
    }
    private IEnumerable<ObjectId> Selectable() => Db.ModelSpace.Cast<ObjectId>().Where(id => id.Target is Entity e && Shown(e));
    private bool Shown(Entity e) => e.Visible && !(e.LayerId.Target is LayerTableRecord l && (l.IsFrozen || l.IsOff));

    // ---- selections ----
    public PromptSelectionResult GetSelection() => GetSelection(new PromptSelectionOptions(), null);
    public PromptSelectionResult GetSelection(SelectionFilter filter) => GetSelection(new PromptSelectionOptions(), filter);
    public PromptSelectionResult GetSelection(PromptSelectionOptions options) => GetSelection(options, null);
    /// <summary>One line answers the selection: W or C and two corners, F and points, ALL, handles or pick points.</summary>
    public PromptSelectionResult GetSelection(PromptSelectionOptions options, SelectionFilter filter)
    {
        while (true)
        {
            var a = Session.Ask(options.MessageForAdding);
            if (a == null || a.Equals("*Cancel*", StringComparison.OrdinalIgnoreCase)) return new PromptSelectionResult(PromptStatus.Cancel, null);
            if (a == "") return new PromptSelectionResult(PromptStatus.Error, null);
            if (options.RaiseKeyword(a)) continue;
            var ids = ParseSelection(a);
            if (ids == null) { Session.Out.WriteLine("*Invalid selection*"); continue; }
            if (options.RejectObjectsOnLockedLayers) ids = ids.Where(i => !(((Entity)i.Target).LayerId.Target is LayerTableRecord l && l.IsLocked)).ToList();
            var picked = ids.Where(i => filter == null || filter.Matches((Entity)i.Target)).ToList();
            if (options.SingleOnly && picked.Count > 1) picked = picked.Take(1).ToList();
            Session.Out.WriteLine($"{picked.Count} found");
            return picked.Count == 0 ? new PromptSelectionResult(PromptStatus.Error, null) : new PromptSelectionResult(PromptStatus.OK, new SelectionSet(picked));
        }
    }
    private List<ObjectId> ParseSelection(string a)
    {
        var parts = a.Split([' '], StringSplitOptions.RemoveEmptyEntries);
        string mode = parts[0].ToUpperInvariant();
        var pts = new List<Point3d>();
        foreach (var s in parts.Skip(mode is "W" or "C" or "F" or "WP" or "CP" ? 1 : 0)) if (TryPoint(s, out var p)) pts.Add(p);
        switch (mode)
        {
            case "ALL": return Selectable().ToList();
            case "W" when pts.Count == 2: return Window(pts[0], pts[1], false, null).ToList();
            case "C" when pts.Count == 2: return Window(pts[0], pts[1], true, null).ToList();
            case "WP" when pts.Count >= 3: return InPolygon(pts, false, null).ToList();
            case "CP" when pts.Count >= 3: return InPolygon(pts, true, null).ToList();
            case "F" when pts.Count >= 2: return Fence(pts, null).ToList();
        }
        var ids = new List<ObjectId>();
        foreach (var s in parts)
        {
            var (id, _) = Pick(s);
            if (id.IsNull) return null;
            ids.Add(id);
        }
        return ids;
    }
    private static PromptSelectionResult Result(IEnumerable<ObjectId> ids)
    {
        var list = ids.ToList();
        return list.Count == 0 ? new PromptSelectionResult(PromptStatus.Error, null) : new PromptSelectionResult(PromptStatus.OK, new SelectionSet(list));
    }
    public PromptSelectionResult SelectAll() => SelectAll(null);
    public PromptSelectionResult SelectAll(SelectionFilter filter) =>
        Result(Db.ModelSpace.Cast<ObjectId>().Where(id => id.Target is Entity e && (filter == null || filter.Matches(e))));
    public PromptSelectionResult SelectWindow(Point3d pt1, Point3d pt2) => Result(Window(pt1, pt2, false, null));
    public PromptSelectionResult SelectWindow(Point3d pt1, Point3d pt2, SelectionFilter filter) => Result(Window(pt1, pt2, false, filter));
    public PromptSelectionResult SelectCrossingWindow(Point3d pt1, Point3d pt2) => Result(Window(pt1, pt2, true, null));
    public PromptSelectionResult SelectCrossingWindow(Point3d pt1, Point3d pt2, SelectionFilter filter) => Result(Window(pt1, pt2, true, filter));
    /// <summary>
    /// forceSubEntitySelection is ignored in this stub.
    /// </summary>
    public PromptSelectionResult SelectCrossingWindow(Point3d pt1, Point3d pt2, SelectionFilter filter, bool forceSubEntitySelection) => Result(Window(pt1, pt2, true, filter));
    public PromptSelectionResult SelectWindowPolygon(Point3dCollection polygon) => Result(InPolygon(polygon.Cast<Point3d>().ToList(), false, null));
    public PromptSelectionResult SelectWindowPolygon(Point3dCollection polygon, SelectionFilter filter) => Result(InPolygon(polygon.Cast<Point3d>().ToList(), false, filter));
    public PromptSelectionResult SelectCrossingPolygon(Point3dCollection polygon) => Result(InPolygon(polygon.Cast<Point3d>().ToList(), true, null));
    public PromptSelectionResult SelectCrossingPolygon(Point3dCollection polygon, SelectionFilter filter) => Result(InPolygon(polygon.Cast<Point3d>().ToList(), true, filter));
    public PromptSelectionResult SelectFence(Point3dCollection fence) => Result(Fence(fence.Cast<Point3d>().ToList(), null));
    public PromptSelectionResult SelectFence(Point3dCollection fence, SelectionFilter filter) => Result(Fence(fence.Cast<Point3d>().ToList(), filter));
    public PromptSelectionResult SelectImplied() => Result(Implied.Where(i => !i.IsErased));
    /// <summary>
    /// No previous selection is kept in this stub, so this always gives an Error status with no
    /// set.
    /// </summary>
    public PromptSelectionResult SelectPrevious() => Result([]);
    public PromptSelectionResult SelectLast() => Result(Db.ModelSpace.Cast<ObjectId>().Reverse().Take(1));
    public void SetImpliedSelection(ObjectId[] selectedObjects) => Implied = selectedObjects ?? [];
    public void SetImpliedSelection(SelectionSet selectionSet) => Implied = selectionSet?.GetObjectIds() ?? [];

    private IEnumerable<ObjectId> Window(Point3d a, Point3d b, bool crossing, SelectionFilter filter) =>
        InPolygon([a, new Point3d(b.X, a.Y, 0), b, new Point3d(a.X, b.Y, 0)], crossing, filter);
    private IEnumerable<ObjectId> InPolygon(List<Point3d> pts, bool crossing, SelectionFilter filter)
    {
        var ring = pts.Select(p => new Coordinate(p.X, p.Y)).Append(new Coordinate(pts[0].X, pts[0].Y)).ToArray();
        var polygon = SegMath.Factory.CreatePolygon(ring);
        // A window of no width (its corners in line) still takes what lies across that line.
        var area = polygon.Area > 0 ? polygon.Buffer(0) : SegMath.Factory.CreateLineString(ring);
        foreach (var id in Selectable())
        {
            var e = (Entity)id.Target;
            if (filter != null && !filter.Matches(e)) continue;
            var shape = Shapes.Of(e);
            if (shape == null || shape.IsEmpty) continue;
            if (crossing ? area.Intersects(shape) : area.Covers(shape)) yield return id;
        }
    }
    private IEnumerable<ObjectId> Fence(List<Point3d> pts, SelectionFilter filter)
    {
        var line = SegMath.Factory.CreateLineString(pts.Select(p => new Coordinate(p.X, p.Y)).ToArray());
        foreach (var id in Selectable())
        {
            var e = (Entity)id.Target;
            if (filter != null && !filter.Matches(e)) continue;
            var shape = Shapes.Of(e);
            if (shape != null && line.Intersects(shape)) yield return id;
        }
    }

    // ---- jigs and boundaries ----
    /// <summary>Runs a jig on the next answer: its sampler takes the answer, then it updates (or draws) once — also when
    /// the sampler finds the point unchanged, as the moves before a click would have left the jig there. Before that,
    /// as AutoCAD's jig loop does before any input, the jig samples and updates once at the cursor, which rests at the
    /// last point taken; so the prompt it then shows is the one for the jig as it stands there.</summary>
    public PromptResult Drag(Jig jig)
    {
        var rest = new JigPrompts { Asked = true, Answer = $"{Session.LastPoint.X.ToString(CultureInfo.InvariantCulture)},{Session.LastPoint.Y.ToString(CultureInfo.InvariantCulture)}" };
        if (jig.RunSampler(rest) == SamplerStatus.OK) jig.Refresh(new WorldDraw());
        var prompts = new JigPrompts();
        var status = jig.RunSampler(prompts);
        if (!prompts.Asked) prompts.AcquirePoint(new JigPromptPointOptions("Drag: "));
        var answer = prompts.Answer;
        var draw = new WorldDraw();
        if (status != SamplerStatus.Cancel) jig.Refresh(draw);
        Session.LastJigPreview = draw.Drawn;
        if (Answer(answer) is PromptStatus s) return new PromptResult(s);
        if (prompts.Keywords.Match(answer) is Keyword kw) return new PromptResult(PromptStatus.Keyword, kw.GlobalName);
        if (status == SamplerStatus.Cancel) return new PromptResult(PromptStatus.Cancel);
        if (TryPoint(answer.TrimStart('@'), out var p)) Session.LastPoint = p;
        return new PromptResult(PromptStatus.OK, answer);
    }
    /// <summary>
    /// Always gives Cancel in this stub, without asking for input or calling the options' callback.
    /// </summary>
    public PromptResult Drag(PromptDragOptions options) => new(PromptStatus.Cancel);

    /// <summary>The smallest area that the visible curves close round a point (islands as more polylines). As in
    /// AutoCAD, curves on layers that are off count; those on frozen layers do not, and ends within the global point
    /// tolerance of another curve meet it.</summary>
    public DBObjectCollection TraceBoundary(Point3d seedPoint, bool detectIslands)
    {
        var result = new DBObjectCollection();
        var lines = Db.ModelSpace.Cast<ObjectId>().Where(i => i.Target is Entity e && e.Visible && !(e.LayerId.Target is LayerTableRecord l && l.IsFrozen))
            .Select(i => Shapes.Outline((Entity)i.Target)).Where(g => g != null && !g.IsEmpty).ToList();
        if (lines.Count == 0) return result;
        var noded = new NetTopologySuite.Operation.Overlay.Snap.GeometrySnapper(SegMath.Factory.BuildGeometry(lines)).SnapToSelf(Tolerance.Global.EqualPoint, false).Union();
        var polygonizer = new NetTopologySuite.Operation.Polygonize.Polygonizer();
        polygonizer.Add(noded);
        var pt = new NetTopologySuite.Geometries.Point(seedPoint.X, seedPoint.Y);
        var face = polygonizer.GetPolygons().OfType<Polygon>().Where(p => p.Contains(pt)).OrderBy(p => p.Area).FirstOrDefault();
        if (face == null) return result;
        result.Add(SegMath.FromRing(face.Shell, seedPoint.Z));
        if (detectIslands) foreach (var hole in face.Holes) result.Add(SegMath.FromRing(hole, seedPoint.Z));
        return result;
    }
    public void Command(params object[] parameter) => Session.RunScripted(parameter);
    /// <summary>
    /// Runs the command synchronously and returns an already completed task.
    /// </summary>
    public Task CommandAsync(params object[] parameter) { Command(parameter); return Task.CompletedTask; }
    internal void RaisePointMonitor() => PointMonitor?.Invoke(this, new PointMonitorEventArgs());
}

public class PromptDragOptions : PromptOptions
{
    /// <summary>
    /// The selection and callback are not kept in this stub.
    /// </summary>
    public PromptDragOptions(SelectionSet selection, string message, DragCallback callback) : base(message) { }
}
public delegate SamplerStatus DragCallback(Point3d current, ref Matrix3d transformation);

/// <summary>An entity's shape for picking and selecting: its outline, or its area when it has one.</summary>
internal static class Shapes
{
    public static NetTopologySuite.Geometries.Geometry Of(Entity e) => e switch
    {
        Hatch h => h.Shape.IsEmpty ? Outline(e) : h.Shape,
        Region r => r.Geom,
        MPolygon m => m.Shape,
        _ => Outline(e),
    };
    /// <summary>The lines an entity is drawn with.</summary>
    public static NetTopologySuite.Geometries.Geometry Outline(Entity e)
    {
        IEnumerable<List<Seg>> runs = e switch
        {
            Curve c => [[.. c.Segs]],
            Region r => r.RingSegs(),
            Hatch h => h.LoopSegs,
            MPolygon m => m.LoopSegs,
            BlockReference br => br.Placed().Select(Outline).Where(g => g != null).SelectMany(g => Enumerable.Range(0, g.NumGeometries).Select(g.GetGeometryN)).OfType<LineString>().Select(ls => Areas.RingSegs(ls, 0)),
            _ => Box(e),
        };
        var strings = runs.Where(r => r.Count > 0).Select(r =>
        {
            var c = SegMath.Path(r);
            return c.Length == 1 ? SegMath.Factory.CreateLineString([c[0], c[0].Copy()]) : SegMath.Factory.CreateLineString(c);
        }).ToArray();
        return strings.Length == 0 ? null : SegMath.Factory.CreateMultiLineString(strings);
    }
    private static IEnumerable<List<Seg>> Box(Entity e)
    {
        if (e.Bounds is not Extents3d b) yield break;
        var a = b.MinPoint; var c = b.MaxPoint;
        var pts = new[] { a, new Point3d(c.X, a.Y, a.Z), c, new Point3d(a.X, c.Y, a.Z), a };
        yield return pts.Zip(pts.Skip(1), (p, q) => (Seg)new LineSeg(p, q)).ToList();
    }
}
