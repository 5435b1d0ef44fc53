// Stand-in for AutoCAD's Autodesk.AutoCAD.EditorInput: prompt options and results, keywords, selection
// sets and filters, and jigs.
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;

namespace Autodesk.AutoCAD.EditorInput;

public enum PromptStatus { None = 5000, Modeless = 5027, Other = 5028, OK = 5100, Keyword = -5005, Cancel = -5002, Error = -5001 }

public class Keyword
{
    public Keyword(string globalName, string localName, string displayName, bool visible, bool enabled)
    { GlobalName = globalName; LocalName = localName ?? globalName; DisplayName = displayName ?? LocalName; Visible = visible; Enabled = enabled; }
    public string GlobalName { get; set; }
    public string LocalName { get; set; }
    public string DisplayName { get; set; }
    public bool Visible { get; set; }
    public bool Enabled { get; set; }
    public bool IsReadOnly => false;
}

public class KeywordCollection : IEnumerable<Keyword>
{
    private readonly List<Keyword> items = [];
    public void Add(string globalName) => Add(globalName, globalName, globalName, true, true);
    public void Add(string globalName, string localName) => Add(globalName, localName, localName, true, true);
    public void Add(string globalName, string localName, string displayName) => Add(globalName, localName, displayName, true, true);
    public void Add(string globalName, string localName, string displayName, bool visible, bool enabled) =>
        items.Add(new Keyword(globalName, localName, displayName, visible, enabled));
    public void Clear() => items.Clear();
    public int Count => items.Count;
    public Keyword this[int index] => items[index];
    public string Default { get; set; } = "";
    public string GetDisplayString(bool showNoDefault) => !items.Any(k => k.Visible) ? "" : "[" + string.Join("/", items.Where(k => k.Visible).Select(k => k.DisplayName)) + "]";
    public IEnumerator<Keyword> GetEnumerator() => items.GetEnumerator();
    System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
    /// <summary>The keyword an answer names: a whole name, or a prefix that only one keyword has.</summary>
    internal Keyword Match(string answer)
    {
        if (string.IsNullOrEmpty(answer)) return null;
        // The prompt gets the names as one list split at spaces, so each word of a name of several words is a
        // keyword of its own, and the word typed comes back.
        var items = this.items.Where(k => k.Enabled).SelectMany(k => k.LocalName == k.GlobalName && k.GlobalName.Contains(' ')
            ? k.GlobalName.Split([' '], StringSplitOptions.RemoveEmptyEntries).Select(w => new Keyword(w, w, w, k.Visible, true)) : [k]).ToList();
        var exact = items.FirstOrDefault(k => k.Enabled && (string.Equals(k.LocalName, answer, StringComparison.OrdinalIgnoreCase) || string.Equals(k.GlobalName, answer, StringComparison.OrdinalIgnoreCase)));
        if (exact != null) return exact;
        var prefixed = items.Where(k => k.Enabled && k.LocalName.StartsWith(answer, StringComparison.OrdinalIgnoreCase)).ToList();
        return prefixed.Count == 1 ? prefixed[0] : null;
    }
}

public abstract class PromptOptions
{
    protected PromptOptions(string message) { Message = message ?? ""; }
    protected PromptOptions(string messageAndKeywords, string globalKeywords) : this(messageAndKeywords)
    {
        SetMessageAndKeywords(messageAndKeywords, globalKeywords);
    }
    public string Message { get; set; }
    public KeywordCollection Keywords { get; } = new();
    public bool AppendKeywordsToMessage { get; set; } = true;
    public bool IsReadOnly => false;
    public void SetMessageAndKeywords(string messageAndKeywords, string globalKeywords)
    {
        Message = messageAndKeywords;
        var locals = System.Text.RegularExpressions.Regex.Match(messageAndKeywords, @"\[([^\]]*)\]");
        var globals = (globalKeywords ?? "").Split([' '], StringSplitOptions.RemoveEmptyEntries);
        var names = locals.Success ? locals.Groups[1].Value.Split('/') : globals;
        Keywords.Clear();
        for (int i = 0; i < globals.Length; i++) Keywords.Add(globals[i], i < names.Length ? names[i] : globals[i], i < names.Length ? names[i] : globals[i], true, true);
    }
    internal virtual string FullMessage
    {
        get
        {
            var m = Message ?? "";
            if (AppendKeywordsToMessage && Keywords.Count > 0 && !m.Contains("[")) m = m.TrimEnd(':', ' ') + " " + Keywords.GetDisplayString(true) + ": ";
            return m;
        }
    }
}

public class PromptPointOptions : PromptOptions
{
    public PromptPointOptions(string message) : base(message) { }
    public PromptPointOptions(string messageAndKeywords, string globalKeywords) : base(messageAndKeywords, globalKeywords) { }
    public bool AllowNone { get; set; }
    public bool AllowArbitraryInput { get; set; }
    public Point3d BasePoint { get; set; }
    public bool UseBasePoint { get; set; }
    public bool UseDashedLine { get; set; }
    public bool LimitsChecked { get; set; }
}

public class PromptCornerOptions : PromptOptions
{
    public PromptCornerOptions(string message, Point3d basePoint) : base(message) { BasePoint = basePoint; }
    public Point3d BasePoint { get; set; }
    public bool UseDashedLine { get; set; }
    public bool AllowNone { get; set; }
    public bool LimitsChecked { get; set; }
}

public abstract class PromptNumericalOptions : PromptOptions
{
    protected PromptNumericalOptions(string message) : base(message) { }
    protected PromptNumericalOptions(string messageAndKeywords, string globalKeywords) : base(messageAndKeywords, globalKeywords) { }
    public bool AllowNone { get; set; }
    public bool AllowZero { get; set; } = true;
    public bool AllowNegative { get; set; } = true;
    public bool AllowArbitraryInput { get; set; }
    public bool UseDefaultValue { get; set; }
}

public class PromptDoubleOptions : PromptNumericalOptions
{
    public PromptDoubleOptions(string message) : base(message) { }
    public PromptDoubleOptions(string messageAndKeywords, string globalKeywords) : base(messageAndKeywords, globalKeywords) { }
    public double DefaultValue { get; set; }
}

public class PromptDistanceOptions : PromptDoubleOptions
{
    public PromptDistanceOptions(string message) : base(message) { }
    public Point3d BasePoint { get; set; }
    public bool UseBasePoint { get; set; }
    public bool UseDashedLine { get; set; }
    public bool Only2d { get; set; }
}

public class PromptAngleOptions : PromptDoubleOptions
{
    public PromptAngleOptions(string message) : base(message) { }
    public Point3d BasePoint { get; set; }
    public bool UseBasePoint { get; set; }
}

public class PromptIntegerOptions : PromptNumericalOptions
{
    public PromptIntegerOptions(string message) : base(message) { }
    public PromptIntegerOptions(string messageAndKeywords, string globalKeywords) : base(messageAndKeywords, globalKeywords) { }
    public PromptIntegerOptions(string messageAndKeywords, string globalKeywords, int lowerLimit, int upperLimit) : base(messageAndKeywords, globalKeywords) { LowerLimit = lowerLimit; UpperLimit = upperLimit; }
    public int DefaultValue { get; set; }
    public int LowerLimit { get; set; } = int.MinValue;
    public int UpperLimit { get; set; } = int.MaxValue;
}

public class PromptStringOptions : PromptOptions
{
    public PromptStringOptions(string message) : base(message) { }
    public bool AllowSpaces { get; set; }
    public string DefaultValue { get; set; } = "";
    public bool UseDefaultValue { get; set; }
}

public class PromptKeywordOptions : PromptOptions
{
    public PromptKeywordOptions(string message) : base(message) { }
    public PromptKeywordOptions(string messageAndKeywords, string globalKeywords) : base(messageAndKeywords, globalKeywords) { }
    public bool AllowNone { get; set; }
    public bool AllowArbitraryInput { get; set; }
}

public class PromptEntityOptions : PromptOptions
{
    internal readonly List<(Type Type, bool Exact)> Allowed = [];
    internal string RejectMessage = "";
    public PromptEntityOptions(string message) : base(message) { }
    public PromptEntityOptions(string messageAndKeywords, string globalKeywords) : base(messageAndKeywords, globalKeywords) { }
    public bool AllowNone { get; set; }
    public bool AllowObjectOnLockedLayer { get; set; }
    public void SetRejectMessage(string message) => RejectMessage = message;
    public void AddAllowedClass(Type type, bool exactMatch) => Allowed.Add((type, exactMatch));
    public void RemoveAllowedClass(Type type) => Allowed.RemoveAll(a => a.Type == type);
    internal bool Accepts(DBObject o) => Allowed.Count == 0 || Allowed.Any(a => a.Exact ? o.GetType() == a.Type : a.Type.IsInstanceOfType(o));
}

public class PromptNestedEntityOptions : PromptOptions
{
    public PromptNestedEntityOptions(string message) : base(message) { }
    public bool AllowNone { get; set; }
    public Point3d NonInteractivePickPoint { get; set; }
    public bool UseNonInteractivePickPoint { get; set; }
}

public class PromptSelectionOptions
{
    public string MessageForAdding { get; set; } = "Select objects: ";
    public string MessageForRemoval { get; set; } = "Remove objects: ";
    public bool SingleOnly { get; set; }
    public bool SinglePickInSpace { get; set; }
    public bool AllowDuplicates { get; set; }
    public bool RejectObjectsOnLockedLayers { get; set; }
    public bool RejectObjectsFromNonCurrentSpace { get; set; }
    public bool RejectPaperspaceViewport { get; set; }
    public bool AllowSubSelections { get; set; }
    public bool ForceSubSelections { get; set; }
    public bool SelectEverythingInAperture { get; set; }
    public KeywordCollection Keywords { get; } = new();
    public event SelectionTextInputEventHandler KeywordInput;
    public event SelectionTextInputEventHandler UnknownInput;
    internal bool RaiseKeyword(string input)
    {
        var k = Keywords.Match(input);
        if (k == null || KeywordInput == null) return false;
        KeywordInput(this, new SelectionTextInputEventArgs(k.GlobalName));
        return true;
    }
    /// <summary>
    /// The first argument is ignored, so each keyword's local and display name equal its global
    /// name; AutoCAD takes the local names from that first argument.
    /// </summary>
    public void SetKeywords(string keywords, string globalKeywords)
    {
        foreach (var k in (globalKeywords ?? "").Split([' '], StringSplitOptions.RemoveEmptyEntries)) Keywords.Add(k);
    }
}

public delegate void SelectionTextInputEventHandler(object sender, SelectionTextInputEventArgs e);

public class SelectionTextInputEventArgs : EventArgs
{
    internal SelectionTextInputEventArgs(string input) { Input = input; }
    public string Input { get; }
    /// <summary>
    /// This and RemoveObjects have empty bodies here, so a keyword handler cannot change the
    /// selection. In AutoCAD, they add objects to or remove them from the selection being built.
    /// </summary>
    public void AddObjects(ObjectId[] ids) { }
    public void RemoveObjects(ObjectId[] ids) { }
}

public class PromptResult
{
    internal PromptResult(PromptStatus status, string stringResult = "") { Status = status; StringResult = stringResult ?? ""; }
    public PromptStatus Status { get; }
    public string StringResult { get; }
    public override string ToString() => $"({Status},{StringResult})";
}

public class PromptPointResult : PromptResult
{
    internal PromptPointResult(PromptStatus status, Point3d value, string keyword = "") : base(status, keyword) { Value = value; }
    public Point3d Value { get; }
}

public class PromptDoubleResult : PromptResult
{
    internal PromptDoubleResult(PromptStatus status, double value, string keyword = "") : base(status, keyword) { Value = value; }
    public double Value { get; }
}

public class PromptIntegerResult : PromptResult
{
    internal PromptIntegerResult(PromptStatus status, int value, string keyword = "") : base(status, keyword) { Value = value; }
    public int Value { get; }
}

public class PromptEntityResult : PromptResult
{
    internal PromptEntityResult(PromptStatus status, ObjectId id, Point3d picked, string keyword = "") : base(status, keyword) { ObjectId = id; PickedPoint = picked; }
    public ObjectId ObjectId { get; }
    public Point3d PickedPoint { get; }
}

public class PromptNestedEntityResult : PromptEntityResult
{
    private readonly ObjectId[] containers;
    internal PromptNestedEntityResult(PromptStatus status, ObjectId id, Point3d picked, ObjectId[] containers, Matrix3d transform, string keyword = "")
        : base(status, id, picked, keyword) { this.containers = containers; Transform = transform; }
    public Matrix3d Transform { get; }
    public ObjectId[] GetContainers() => containers;
    public bool HasContainers => containers.Length > 0;
}

public class PromptSelectionResult
{
    internal PromptSelectionResult(PromptStatus status, SelectionSet value) { Status = status; Value = value; }
    public PromptStatus Status { get; }
    public SelectionSet Value { get; }
}

public class SelectedObject
{
    internal SelectedObject(ObjectId id) { ObjectId = id; }
    public ObjectId ObjectId { get; }
    /// <summary>
    /// This is always PickPoint in this stub, whatever way the set was built. AutoCAD reports the
    /// method actually used, such as Window, Crossing or Fence.
    /// </summary>
    public SelectionMethod SelectionMethod => SelectionMethod.PickPoint;
}

public enum SelectionMethod { NonGraphical = 0, PickPoint = 1, Window = 2, Crossing = 3, Fence = 4, SubEntity = 5 }

public class SelectionSet : IEnumerable<SelectedObject>
{
    private readonly List<ObjectId> ids;
    internal SelectionSet(IEnumerable<ObjectId> ids) { this.ids = ids.Distinct().ToList(); }
    public static SelectionSet FromObjectIds(ObjectId[] ids) => new(ids);
    public int Count => ids.Count;
    public SelectedObject this[int index] => new(ids[index]);
    public ObjectId[] GetObjectIds() => [.. ids];
    public IEnumerator<SelectedObject> GetEnumerator() => ids.Select(i => new SelectedObject(i)).GetEnumerator();
    System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator() => GetEnumerator();
    public void CopyTo(SelectedObject[] array, int index) => this.ToList().CopyTo(array, index);
}

/// <summary>Matches entities by DXF group codes: type (0), layer (8), block name (2), colour (62), XData
/// application (1001), with wildcards, comma lists, '~' negation and the -4 operators.</summary>
public class SelectionFilter
{
    private readonly TypedValue[] values;
    public SelectionFilter(TypedValue[] value) { values = value ?? []; }
    public TypedValue[] GetFilter() => values;
    internal bool Matches(Entity e)
    {
        int i = 0;
        return Group(e, ref i, "AND");
    }
    private bool Group(Entity e, ref int i, string op)
    {
        var results = new List<bool>();
        while (i < values.Length)
        {
            var tv = values[i++];
            if (tv.TypeCode == -4)
            {
                var s = Convert.ToString(tv.Value).Trim().ToUpperInvariant();
                if (s.StartsWith("<")) results.Add(Group(e, ref i, s.Substring(1)));
                else if (s.EndsWith(">")) break;
                else results.Add(Compare(e, values[i - 1], values.Length > i ? values[i++] : default, s));
            }
            else results.Add(Test(e, tv));
        }
        return op switch
        {
            "OR" => results.Any(r => r),
            "NOT" => !results.All(r => r),
            "XOR" => results.Count(r => r) == 1,
            _ => results.All(r => r),
        };
    }
    /// <summary>
    /// A relational operator never compares numbers here. With "=" or "*" the item must match, and
    /// with any other relation it must fail. AutoCAD compares the entity's numeric value using
    /// &lt;, &gt;, != and the like, and "*" always passes.
    /// </summary>
    private static bool Compare(Entity e, TypedValue op, TypedValue tv, string relation) => Test(e, tv) == (relation is "=" or "*");
    private static bool Test(Entity e, TypedValue tv)
    {
        string text = Convert.ToString(tv.Value, System.Globalization.CultureInfo.InvariantCulture);
        // Group codes not listed below match every entity in this stub, whereas AutoCAD filters on
        // them. Code 67 passes only for 0 and code 410 tests the pattern against "Model", so every
        // entity is treated as lying in model space.
        return tv.TypeCode switch
        {
            0 => Wild(DxfNames.Of(e.GetType()), text),
            8 => Wild(e.Layer, text),
            2 => e is BlockReference b && Wild(b.Name, text),
            62 => e.ColorIndex == Convert.ToInt16(tv.Value),
            6 => Wild(e.Linetype, text),
            1001 => e.GetXDataForApplication(text) != null || (text.Contains('*') && e.XData != null),
            1000 => e.XData?.AsArray().Any(x => x.TypeCode == 1000 && Wild(Convert.ToString(x.Value), text)) == true,
            67 => Convert.ToInt32(tv.Value) == 0,
            410 => Wild("Model", text),
            _ => true,
        };
    }
    /// <summary>AutoCAD wildcards: '*', '?', '#', '@', comma-separated alternatives, '~' to negate.</summary>
    internal static bool Wild(string value, string pattern)
    {
        foreach (var alt in pattern.Split(','))
        {
            bool neg = alt.StartsWith("~");
            var p = neg ? alt.Substring(1) : alt;
            var rx = "^" + System.Text.RegularExpressions.Regex.Escape(p).Replace(@"\*", ".*").Replace(@"\?", ".").Replace("#", "[0-9]").Replace("@", "[A-Za-z]") + "$";
            bool m = System.Text.RegularExpressions.Regex.IsMatch(value ?? "", rx, System.Text.RegularExpressions.RegexOptions.IgnoreCase);
            if (m != neg) return true;
        }
        return false;
    }
}

public enum SamplerStatus { OK = 0, NoChange = 1, Cancel = 2 }

[Flags]
public enum UserInputControls
{
    GovernedByOrthoMode = 1, NullResponseAccepted = 2, DontEchoCancelForCtrlC = 4, DontUpdateLastPoint = 8, NoDwgLimitsChecking = 16,
    NoZeroResponseAccepted = 32, NoNegativeResponseAccepted = 64, Accept3dCoordinates = 128, AcceptMouseUpAsPoint = 256,
    AnyBlankTerminatesInput = 512, InitialBlankTerminatesInput = 1024, AcceptOtherInputString = 2048, GovernedByUCSDetect = 4096,
    NoZDirectionOrtho = 8192, UseBasePointElevation = 16384, NoDwgLimitsCheckingOrthoMode = 32768,
}

public enum CursorType { NotSpecified = -1, Crosshair = 0, RectangularCursor = 1, RubberBand = 2, NoSpecialCursor = 3, Invisible = 7, EntitySelect = 8 }

public abstract class JigPromptOptions
{
    protected JigPromptOptions() { }
    protected JigPromptOptions(string message) { Message = message; }
    public string Message { get; set; } = "";
    public KeywordCollection Keywords { get; } = new();
    public UserInputControls UserInputControls { get; set; }
    public CursorType Cursor { get; set; }
    public bool AppendKeywordsToMessage { get; set; } = true;
    /// <summary>
    /// Unlike PromptOptions.SetMessageAndKeywords above, this ignores the bracketed local names in
    /// the message, so local and display names equal the global ones. AutoCAD reads the local names
    /// from the message.
    /// </summary>
    public void SetMessageAndKeywords(string messageAndKeywords, string globalKeywords)
    {
        Message = messageAndKeywords; Keywords.Clear();
        foreach (var k in (globalKeywords ?? "").Split([' '], StringSplitOptions.RemoveEmptyEntries)) Keywords.Add(k);
    }
}

public class JigPromptPointOptions : JigPromptOptions
{
    public JigPromptPointOptions() { }
    public JigPromptPointOptions(string message) : base(message) { }
    public JigPromptPointOptions(string messageAndKeywords, string globalKeywords) : base(messageAndKeywords) { SetMessageAndKeywords(messageAndKeywords, globalKeywords); }
    public Point3d BasePoint { get; set; }
    public bool UseBasePoint { get; set; }
}

public class JigPromptDistanceOptions : JigPromptOptions
{
    public JigPromptDistanceOptions() { }
    public JigPromptDistanceOptions(string message) : base(message) { }
    public Point3d BasePoint { get; set; }
    public bool UseBasePoint { get; set; }
    public double DefaultValue { get; set; }
}

public class JigPromptAngleOptions : JigPromptOptions
{
    public JigPromptAngleOptions() { }
    public JigPromptAngleOptions(string message) : base(message) { }
    public Point3d BasePoint { get; set; }
    public bool UseBasePoint { get; set; }
    public double DefaultValue { get; set; }
}

public class JigPromptStringOptions : JigPromptOptions
{
    public JigPromptStringOptions() { }
    public JigPromptStringOptions(string message) : base(message) { }
}

/// <summary>What a jig's sampler reads: the first acquire of a drag asks the host for the answer; later
/// acquires of the same drag get the same answer.</summary>
public class JigPrompts
{
    internal string Answer;
    internal bool Asked;
    internal KeywordCollection Keywords = new();
    private string Take(JigPromptOptions options)
    {
        if (!Asked)
        {
            Keywords = options.Keywords;
            var m = options.Message ?? "";
            if (options.AppendKeywordsToMessage && Keywords.Count > 0 && !m.Contains("[")) m = m.TrimEnd(':', ' ') + " " + Keywords.GetDisplayString(true) + ": ";
            Answer = Host.Session.Ask(m); Asked = true;
        }
        return Answer;
    }
    public PromptPointResult AcquirePoint(JigPromptPointOptions options) => Editor.PointAnswer(Take(options), options.Keywords, options.UseBasePoint ? options.BasePoint : null, true);
    public PromptPointResult AcquirePoint(string message) => AcquirePoint(new JigPromptPointOptions(message));
    public PromptDoubleResult AcquireDistance(JigPromptDistanceOptions options) => Editor.DoubleAnswer(Take(options), options.Keywords, options.UseBasePoint ? options.BasePoint : null, false);
    public PromptDoubleResult AcquireDistance(string message) => AcquireDistance(new JigPromptDistanceOptions(message));
    public PromptDoubleResult AcquireAngle(JigPromptAngleOptions options) => Editor.DoubleAnswer(Take(options), options.Keywords, options.UseBasePoint ? options.BasePoint : null, true);
    public PromptDoubleResult AcquireAngle(string message) => AcquireAngle(new JigPromptAngleOptions(message));
    public PromptResult AcquireString(JigPromptStringOptions options) => Editor.Answer(Take(options)) is PromptStatus s ? new PromptResult(s) : new PromptResult(PromptStatus.OK, Answer);
}

public abstract class Jig
{
    protected abstract SamplerStatus Sampler(JigPrompts prompts);
    internal SamplerStatus RunSampler(JigPrompts prompts) => Sampler(prompts);
    internal abstract void Refresh(WorldDraw draw);
}

public abstract class EntityJig : Jig
{
    protected EntityJig(Entity entity) { Entity = entity; }
    protected Entity Entity { get; }
    public Entity GetEntity() => Entity;
    protected abstract bool Update();
    internal override void Refresh(WorldDraw draw) { Update(); draw.Geometry.Draw(Entity); }
}

public abstract class DrawJig : Jig
{
    protected abstract bool WorldDraw(WorldDraw draw);
    protected virtual void ViewportDraw(ViewportDraw draw) { }
    /// <summary>
    /// Only WorldDraw is called, and its result is discarded, so ViewportDraw overrides are never
    /// reached in this stub. AutoCAD calls ViewportDraw for each viewport when WorldDraw returns
    /// false.
    /// </summary>
    internal override void Refresh(WorldDraw draw) => WorldDraw(draw);
}
