// Stand-in for AutoCAD's Autodesk.AutoCAD.Colors: index and true colours, transparency.
using Autodesk.AutoCAD.Runtime;

namespace Autodesk.AutoCAD.Colors;

public enum ColorMethod : byte { ByLayer = 192, ByBlock = 193, ByColor = 194, ByAci = 195, ByPen = 196, Foreground = 197, LayerOff = 198, LayerFrozen = 199, None = 200 }

public sealed class Color : IEquatable<Color>
{
    private Color(ColorMethod method, short index, byte r, byte g, byte b) { ColorMethod = method; ColorIndex = index; Red = r; Green = g; Blue = b; }
    public ColorMethod ColorMethod { get; }
    /// <summary>The ACI index: 256 by layer, 0 by block; for a true colour the nearest index.</summary>
    public short ColorIndex { get; }
    public byte Red { get; }
    public byte Green { get; }
    public byte Blue { get; }
    public bool IsByLayer => ColorMethod == ColorMethod.ByLayer;
    public bool IsByBlock => ColorMethod == ColorMethod.ByBlock;
    public bool IsByAci => ColorMethod == ColorMethod.ByAci;
    public bool IsByColor => ColorMethod == ColorMethod.ByColor;
    public bool IsNone => ColorMethod == ColorMethod.None;
    public bool IsForeground => ColorMethod == ColorMethod.Foreground;
    public string ColorName => ColorMethod == ColorMethod.ByColor ? $"{Red},{Green},{Blue}" : ColorNameForDisplay;
    public string ColorNameForDisplay => ColorMethod switch { ColorMethod.ByLayer => "BYLAYER", ColorMethod.ByBlock => "BYBLOCK", ColorMethod.ByColor => $"{Red},{Green},{Blue}", _ => ColorIndex.ToString() };
    /// <summary>
    /// Always empty in this stub, which has no colour books; AutoCAD gives the book of a book
    /// colour.
    /// </summary>
    public string BookName => "";
    public System.Drawing.Color ColorValue => System.Drawing.Color.FromArgb(Red, Green, Blue);
    /// <summary>
    /// Built from the index alone, so a true colour comes out as its nearest index; AutoCAD's
    /// EntityColor keeps the colour method and RGB.
    /// </summary>
    public EntityColor EntityColor => new(ColorIndex);

    public static Color FromColorIndex(ColorMethod colorMethod, short colorIndex)
    {
        if (colorMethod == ColorMethod.ByLayer) colorIndex = 256;
        else if (colorMethod == ColorMethod.ByBlock) colorIndex = 0;
        else if (colorMethod == ColorMethod.ByAci && (colorIndex < 0 || colorIndex > 256)) throw new Runtime.Exception(ErrorStatus.InvalidInput, "eInvalidInput: colour index");
        if (colorMethod == ColorMethod.ByAci && colorIndex == 256) colorMethod = ColorMethod.ByLayer;
        if (colorMethod == ColorMethod.ByAci && colorIndex == 0) colorMethod = ColorMethod.ByBlock;
        var (r, g, b) = Aci.Rgb(colorIndex);
        return new Color(colorMethod, colorIndex, r, g, b);
    }
    public static Color FromRgb(byte red, byte green, byte blue) => new(ColorMethod.ByColor, Aci.Nearest(red, green, blue), red, green, blue);
    public static Color FromColor(System.Drawing.Color color) => FromRgb(color.R, color.G, color.B);
    /// <summary>
    /// The book name is ignored and the colour name must parse as an index in this stub; AutoCAD
    /// looks the name up in the colour book.
    /// </summary>
    public static Color FromNames(string colorName, string bookName) => FromColorIndex(ColorMethod.ByAci, short.Parse(colorName));
    /// <summary>
    /// Always ByLayer in this stub, whatever the name; AutoCAD reads the colour stored under that
    /// name in the drawing.
    /// </summary>
    public static Color FromDictionaryName(string name) => FromColorIndex(ColorMethod.ByLayer, 256);

    public bool Equals(Color o) => o is not null && o.ColorMethod == ColorMethod && o.ColorIndex == ColorIndex && o.Red == Red && o.Green == Green && o.Blue == Blue;
    public override bool Equals(object o) => o is Color c && Equals(c);
    public override int GetHashCode() => ((int)ColorMethod << 24) ^ (ColorIndex << 16) ^ (Red << 8) ^ Green ^ (Blue << 4);
    public static bool operator ==(Color a, Color b) => a is null ? b is null : a.Equals(b);
    public static bool operator !=(Color a, Color b) => !(a == b);
    public override string ToString() => ColorNameForDisplay;
}

public struct EntityColor
{
    public EntityColor(short colorIndex) { ColorIndex = colorIndex; }
    /// <summary>
    /// Keeps only the nearest index and drops the RGB, unlike AutoCAD, where this constructor makes
    /// a true colour.
    /// </summary>
    public EntityColor(byte red, byte green, byte blue) { ColorIndex = Aci.Nearest(red, green, blue); }
    public short ColorIndex { get; }
    public int TrueColor => System.Drawing.Color.FromArgb(Aci.Rgb(ColorIndex).Item1, Aci.Rgb(ColorIndex).Item2, Aci.Rgb(ColorIndex).Item3).ToArgb();
    public static int LookUpRgb(byte colorIndex) { var (r, g, b) = Aci.Rgb(colorIndex); return (r << 16) | (g << 8) | b; }
}

public struct GradientColor
{
    public GradientColor(Color color, float value) { Color = color; Value = value; }
    public Color Color { get; }
    public float Value { get; }
}

public enum TransparencyMethod { ByLayer = 0, ByBlock = 1, ByAlpha = 2, ErrorValue = 3 }

public struct Transparency : IEquatable<Transparency>
{
    public Transparency(byte alpha) { Alpha = alpha; TransparencyMethod = TransparencyMethod.ByAlpha; }
    public Transparency(TransparencyMethod method) { Alpha = 255; TransparencyMethod = method; }
    public byte Alpha { get; }
    public TransparencyMethod TransparencyMethod { get; }
    public bool IsByAlpha => TransparencyMethod == TransparencyMethod.ByAlpha;
    public bool IsByLayer => TransparencyMethod == TransparencyMethod.ByLayer;
    public bool IsByBlock => TransparencyMethod == TransparencyMethod.ByBlock;
    public bool IsClear => IsByAlpha && Alpha == 0;
    public bool IsSolid => IsByAlpha && Alpha == 255;
    public bool Equals(Transparency o) => o.Alpha == Alpha && o.TransparencyMethod == TransparencyMethod;
    public override bool Equals(object o) => o is Transparency t && Equals(t);
    public override int GetHashCode() => Alpha ^ ((int)TransparencyMethod << 8);
    public static bool operator ==(Transparency a, Transparency b) => a.Equals(b);
    public static bool operator !=(Transparency a, Transparency b) => !a.Equals(b);
}

/// <summary>The AutoCAD Color Index: its first colours by name and a spread of hues for the rest.</summary>
internal static class Aci
{
    public static (byte, byte, byte) Rgb(int i) => i switch
    {
        1 => (255, 0, 0), 2 => (255, 255, 0), 3 => (0, 255, 0), 4 => (0, 255, 255), 5 => (0, 0, 255), 6 => (255, 0, 255),
        7 or 0 or 256 => (255, 255, 255), 8 => (128, 128, 128), 9 => (192, 192, 192),
        >= 250 and <= 255 => ((byte)(51 * (i - 250)), (byte)(51 * (i - 250)), (byte)(51 * (i - 250))),
        _ => Hue(i),
    };
    private static (byte, byte, byte) Hue(int i)
    {
        double h = ((i - 10) / 10) * 15.0, v = (i % 2 == 0) ? 1.0 : 0.65, s = ((i % 10) / 2) switch { 0 => 1.0, 1 => 0.75, 2 => 0.5, 3 => 0.35, _ => 0.2 };
        double c = v * s, x = c * (1 - Math.Abs(h / 60 % 2 - 1)), m = v - c;
        var (r, g, b) = h < 60 ? (c, x, 0.0) : h < 120 ? (x, c, 0.0) : h < 180 ? (0.0, c, x) : h < 240 ? (0.0, x, c) : h < 300 ? (x, 0.0, c) : (c, 0.0, x);
        return ((byte)((r + m) * 255), (byte)((g + m) * 255), (byte)((b + m) * 255));
    }
    public static short Nearest(byte r, byte g, byte b)
    {
        short best = 7; double bd = double.MaxValue;
        for (short i = 1; i < 256; i++) { var (x, y, z) = Rgb(i); double d = (x - r) * (x - r) + (y - g) * (y - g) + (z - b) * (z - b); if (d < bd) { bd = d; best = i; } }
        return best;
    }
}
