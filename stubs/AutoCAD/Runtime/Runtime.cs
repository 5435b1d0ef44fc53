// Stand-in for AutoCAD's Autodesk.AutoCAD.Runtime: command registration, the plug-in entry point, errors.
namespace Autodesk.AutoCAD.Runtime;

[Flags]
public enum CommandFlags { Modal = 0, Transparent = 1, UsePickSet = 2, Redraw = 4, NoPaperSpace = 64, NoBlockEditor = 0x400000, Session = 0x200000, DocExclusiveLock = 0x4000 }

[AttributeUsage(AttributeTargets.Method, AllowMultiple = true)]
public sealed class CommandMethodAttribute : Attribute
{
    public CommandMethodAttribute(string globalName) { GlobalName = globalName; }
    public CommandMethodAttribute(string globalName, CommandFlags flags) : this(globalName) { Flags = flags; }
    public CommandMethodAttribute(string groupName, string globalName, CommandFlags flags) : this(globalName, flags) { GroupName = groupName; }
    public CommandMethodAttribute(string groupName, string globalName, string localizedNameId, CommandFlags flags) : this(groupName, globalName, flags) { }
    public string GlobalName { get; }
    public string GroupName { get; }
    public CommandFlags Flags { get; }
}

[AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
public sealed class CommandClassAttribute : Attribute
{
    public CommandClassAttribute(Type type) { Type = type; }
    public Type Type { get; }
}

[AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
public sealed class ExtensionApplicationAttribute : Attribute
{
    public ExtensionApplicationAttribute(Type type) { Type = type; }
    public Type Type { get; }
}

public interface IExtensionApplication
{
    void Initialize();
    void Terminate();
}

public enum ErrorStatus
{
    OK = 0, NotImplementedYet = 1, InvalidInput = 3, InvalidIndex = 6, KeyNotFound = 15, DuplicateKey = 17,
    NullObjectId = 25, NotApplicable = 26, InvalidKey = 30, WasErased = 33, NotOpenForWrite = 36, OnLockedLayer = 44,
    DuplicateRecordName = 46, RegappIdNotFound = 72, GeneralModelingFailure = 98, UserBreak = 80, InvalidExtents = 176,
    NoIntersections = 282, NotInDatabase = 105, NullEntityPointer = 5, DegenerateGeometry = 104, InvalidDxfCode = 68,
}

public class Exception : System.Exception
{
    public Exception() : this(ErrorStatus.NotApplicable) { }
    public Exception(ErrorStatus status) : base(status.ToString()) { ErrorStatus = status; }
    public Exception(ErrorStatus status, string message) : base(message) { ErrorStatus = status; }
    public ErrorStatus ErrorStatus { get; }
}

/// <summary>The base of the host's wrapped objects.</summary>
public abstract class DisposableWrapper : IDisposable
{
    public bool IsDisposed { get; private set; }
    public bool AutoDelete { get; set; } = true;
    public IntPtr UnmanagedObject => IntPtr.Zero;
    public virtual void Dispose() { Dispose(true); IsDisposed = true; GC.SuppressFinalize(this); }
    protected virtual void Dispose(bool disposing) { }
    /// <summary>Two wrappers are equal when they wrap the same object (here: are the same object).</summary>
    public static bool operator ==(DisposableWrapper a, DisposableWrapper b) => ReferenceEquals(a, b);
    public static bool operator !=(DisposableWrapper a, DisposableWrapper b) => !ReferenceEquals(a, b);
    public override bool Equals(object obj) => ReferenceEquals(this, obj);
    public override int GetHashCode() => System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(this);
}

public abstract class RXObject : DisposableWrapper, ICloneable
{
    public static RXClass GetClass(Type type) => RXClass.GetClass(type);
    public virtual object Clone() => MemberwiseClone();
}

/// <summary>Runtime class of a host object: its managed type and DXF name.</summary>
public class RXClass
{
    private RXClass(Type type) { Type = type; }
    public Type Type { get; }
    public string Name => "AcDb" + Type.Name;
    public string DxfName => DatabaseServices.DxfNames.Of(Type);
    public static RXClass GetClass(Type type) => new(type);
    public bool IsDerivedFrom(RXClass other) => other.Type.IsAssignableFrom(Type);
    public override bool Equals(object obj) => obj is RXClass c && c.Type == Type;
    public override int GetHashCode() => Type.GetHashCode();
    public static bool operator ==(RXClass a, RXClass b) => a?.Type == b?.Type;
    public static bool operator !=(RXClass a, RXClass b) => !(a == b);
}

/// <summary>Object overrules: registered per class and consulted by the host where it implements the behaviour.</summary>
public abstract class Overrule : RXObject
{
    internal static readonly List<(RXClass Class, Overrule Rule)> Registered = [];
    public static bool Overruling { get; set; }
    public static void AddOverrule(RXClass rxClass, Overrule overrule, bool last) => Registered.Add((rxClass, overrule));
    public static void RemoveOverrule(RXClass rxClass, Overrule overrule) => Registered.RemoveAll(r => r.Class == rxClass && r.Rule == overrule);
    public void SetCustomFilter() { }
}

/// <summary>The status-bar progress meter: Start shows its message, MeterProgress steps it up to the limit.</summary>
public class ProgressMeter : DisposableWrapper
{
    private int limit, position;
    public void SetLimit(int max) => limit = max;
    public void Start(string displayString) { position = 0; Host.Session.Out.WriteLine(displayString); }
    public void MeterProgress() => position = Math.Min(limit, position + 1);
    public void Stop() => position = limit;
}

public enum DistanceUnitFormat { Current = -1, Scientific = 1, Decimal = 2, Engineering = 3, Architectural = 4, Fractional = 5 }

/// <summary>Distances to and from text, as the command line shows them (architectural: feet and inches).</summary>
public static class Converter
{
    public static string DistanceToString(double value, DistanceUnitFormat format, int precision)
    {
        if (format != DistanceUnitFormat.Architectural && format != DistanceUnitFormat.Engineering)
            return value.ToString("F" + Math.Max(precision, 0), System.Globalization.CultureInfo.InvariantCulture);
        double inches = Math.Round(Math.Abs(value), Math.Max(precision, 0));
        int feet = (int)(inches / 12);
        return (value < 0 ? "-" : "") + $"{feet}'-{(inches - feet * 12).ToString(System.Globalization.CultureInfo.InvariantCulture)}\"";
    }
    /// <summary>A number (in drawing units, inches for feet-and-inch formats), or feet and inches as 5'-6", 5' or 6".</summary>
    public static double StringToDistance(string value, DistanceUnitFormat format)
    {
        var inv = System.Globalization.CultureInfo.InvariantCulture;
        if (double.TryParse(value, System.Globalization.NumberStyles.Float, inv, out double number)) return number;
        var m = System.Text.RegularExpressions.Regex.Match(value.Trim(), "^(?:([0-9.]+)')?-?(?:([0-9.]+)\"?)?$");
        if (!m.Success || m.Length == 0) throw new Exception(ErrorStatus.InvalidInput);
        return (m.Groups[1].Success ? double.Parse(m.Groups[1].Value, inv) * 12 : 0) + (m.Groups[2].Success ? double.Parse(m.Groups[2].Value, inv) : 0);
    }
}
