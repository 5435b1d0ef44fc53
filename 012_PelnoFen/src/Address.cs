/*
 * Supplies fixed lookup data: a base of file-path properties that subclasses fill with
 * block-drawing and icon-folder paths, nominal pipe sizes per unit system, and sprinkler spacing
 * and coverage choices per head kind and unit. Every list and dictionary is built new on each
 * call, so a caller may change one without touching another's. Spacing feeds coverage: a string
 * returned by a spacing method is the key that the matching coverage method compares exactly, and
 * FormPopulator picks the sidewall or pendent pair by orientation.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
namespace PelnoFen;
/// <summary>
/// Each path property defaults to the empty string, so a subclass overrides only the paths it has
/// and the rest read as empty rather than null.
/// </summary>
public abstract class Address
{
    public virtual string BravotraDwgAddress { get; } = "";
    public virtual string BRAVOTRABmpAddress { get; } = "";

    public virtual string UserDwgAddress { get; } = "";
    public virtual string UserBmpAddress { get; } = "";

    /// <summary>
    /// Static initializers run in textual order, so this must stay above cadPath, which reads it
    /// during its own initialization.
    /// </summary>
    public static readonly string dllPath = Assembly.GetExecutingAssembly().Location;
    /// <summary>
    /// Two levels up from the dll file: the first step gives the dll's own folder, the second that
    /// folder's parent.
    /// </summary>
    public static readonly string cadPath = GetParentDirectory(dllPath, 2);
    /// <summary>
    /// Climbs levelsUp parents and appends a backslash; zero returns the path itself plus a
    /// backslash. Climbing past a root makes Directory.GetParent return null, and reading FullName
    /// then throws.
    /// </summary>
    public static string GetParentDirectory(string path, int levelsUp) 
    { 
        string currentPath = path; 
        for (int i = 0; i < levelsUp; i++) 
            currentPath = Directory.GetParent(currentPath).FullName;

        // For X\bin\lib.dll with levelsUp 2, the loop gives X\bin, then X, and the result is X\.
        return currentPath + @"\";
    }
}

public class PipeData
{
    /// <summary>
    /// Any unit value other than metric or imperial returns an empty list. Both lists hold sixteen
    /// entries with Undefined first, so index i names the same size in each: index 3 is 25 in one
    /// and 1" in the other.
    /// </summary>
    public static List<string> GetSize(PelnoFen.Enums.Unit unit)
    {
        List<string> sizes = [];
        switch (unit)
        {
            case Enums.Unit.metric: sizes = new() { "Undefined", "15", "20", "25", "32", "40", "50", "65", "80", "90", "100", "125", "150", "200", "250", "300" }; break;
            case Enums.Unit.imperial: sizes = new() { "Undefined", "1/2\"", "3/4\"", "1\"", "1-1/4\"", "1-1/2\"", "2\"", "2-1/2\"", "3\"", "3-1/2\"", "4\"", "5\"", "6\"", "8\"", "10\"", "12\"" }; break;
        }
        return sizes;
    }
}

public static class SprinklerData
{
    /// <summary>
    /// Any unit other than imperial takes the metric branch. Metric entries pair with imperial ones
    /// by position, e.g. 14 x 12 with 4.3 x 3.7. Head kinds other than the three listed throw
    /// NotImplementedException.
    /// </summary>
    public static List<string> GetSidewallSpacing(PelnoFen.Enums.Unit unit, PelnoFen.Enums.SprinklerType splrType)
    {
        switch (splrType)
        {
            case Enums.SprinklerType.Standard:

                if (unit == Enums.Unit.imperial) return new() { "10 x 10", "14 x 12", "14 x 14" };
                else return new() { "3 x 3", "4.3 x 3.7", "4.3 x 4.3" };

            case Enums.SprinklerType.Extended:
               
                if (unit == Enums.Unit.imperial) return new() { "16 x 16", "16 x 18", "16 x 20", "16 x 22", "16 x 24" };
                else return new() { "4.9 x 4.9", "4.9 x 5.5", "4.9 x 6.1", "4.9 x 6.7", "4.9 x 7.3" };

            case Enums.SprinklerType.Residential:
                if (unit == Enums.Unit.imperial) return new() { "12 x 12", "14 x 14", "16 x 16", "16 x 18", "16 x 20", "18 x 18", "18 x 20" };
                else return new() { "3.6 x 3.6", "4.3 x 4.3", "4.9 x 4.9", "4.9 x 5.5", "4.9 x 6.1", "5.5 x 5.5", "5.5 x 6.1" };

            default:throw new NotImplementedException("Sprinkler not supported yet");
        }
    }

    /// <summary>
    /// sidewallSpacing must be a string from GetSidewallSpacing for the same unit and kind. For
    /// Standard an unlisted value, including the default null, throws. Extended and Residential
    /// return an empty list whatever the spacing.
    /// </summary>
    public static List<string> GetSidewallCoverage(PelnoFen.Enums.Unit unit, PelnoFen.Enums.SprinklerType splrType, string? sidewallSpacing=null )
    {
        switch (splrType)
        {
            case Enums.SprinklerType.Standard:

                if (unit == Enums.Unit.imperial)
                {
                    if (sidewallSpacing == "10 x 10") return new() { "80" ,"100"};
                    else if (sidewallSpacing == "14 x 12") return new() { "120"};
                    else if (sidewallSpacing == "14 x 14") return new() { "196" };
                    else throw new Exception("srpnkler data not supported");
                }
                else
                {
                    // Each figure is the imperial coverage at the same position times about
                    // 0.0929, e.g. 100 gives 9.3 and 196 gives 18.2.
                    if (sidewallSpacing == "3 x 3") return new() { "7.4", "9.3" };
                    else if (sidewallSpacing == "4.3 x 3.7") return new() { "11.1" };
                    else if (sidewallSpacing == "4.3 x 4.3") return new() { "18.2" };
                    else throw new Exception("srpnkler data not supported");
                }

            // Extended and Residential spacings are whole "a x b" areas: no coverage to pick.
            case Enums.SprinklerType.Extended:
            case Enums.SprinklerType.Residential:
                return new();

            default: throw new NotImplementedException("sprinkler not implemented yet");
        }
    }

    /// <summary>
    /// A new dictionary on each call, with six keys and empty values, so one caller's filled-in
    /// spec never shows up in another's.
    /// </summary>
    public static Dictionary<string, string> GetSprinklerSpec()
    {
        return new()
        {
            {"Make",""},
            {"Temperature",""},
            {"Size",""},
            {"K Factor",""},
            {"Finish",""},
            {"Response",""}
        };
    }

    /// <summary>
    /// Standard, CMSA and ESFR give single distances, while Residential and Extended give the same
    /// two-sided list. Other kinds throw NotImplementedException, and any non-imperial unit takes
    /// the metric branch.
    /// </summary>
    public static List<string> GetPendentSpacing(PelnoFen.Enums.Unit unit, PelnoFen.Enums.SprinklerType splrType)
    {
        switch (splrType)
        {
            case Enums.SprinklerType.Standard:
                if (unit == Enums.Unit.imperial) return new() { "12", "15" };
                else return new() { "3.7", "4.6" };

            case Enums.SprinklerType.Residential:
                if (unit == Enums.Unit.imperial) return new() { "12 x 12", "14 x 14", "16 x 16", "18 x 18", "20 x 20" };
                else return new() { "3.6 x 3.6", "4.3 x 4.3", "4.9 x 4.9", "5.5 x 5.5", "6.1 x 6.1" };

            case Enums.SprinklerType.Extended:
                if (unit == Enums.Unit.imperial) return new() { "12 x 12", "14 x 14", "16 x 16", "18 x 18", "20 x 20" };
                else return new() { "3.6 x 3.6", "4.3 x 4.3", "4.9 x 4.9", "5.5 x 5.5", "6.1 x 6.1" };

            case Enums.SprinklerType.CMSA:

                if (unit == Enums.Unit.imperial) return new() { "12", "10" };
                else return new() { "3.7", "3" };

            case Enums.SprinklerType.ESFR:

                if (unit == Enums.Unit.imperial) return new() { "12", "10" };
                else return new() { "3.7", "3" };

            default: throw new NotImplementedException("sprinkler not supported yet");
        }
    }

    /// <summary>
    /// pendentSpacing is matched exactly only for Standard and CMSA, where an unlisted value throws
    /// ArgumentException. ESFR ignores it and returns one figure, Extended and Residential return
    /// an empty list, and any other kind throws ArgumentException.
    /// </summary>
    public static List<string> GetPendentCoverage(PelnoFen.Enums.Unit unit, PelnoFen.Enums.SprinklerType splrType, string pendentSpacing)
    {
        switch (splrType)
        {
            case Enums.SprinklerType.Standard:

                if (unit == Enums.Unit.imperial)
                {
                    if (pendentSpacing == "12") return new List<string>() { "90", "100" };
                    else if (pendentSpacing == "15") return new List<string>() { "130", "168", "200", "225" };
                    else throw new ArgumentException("spacing is not currect");
                }
                else
                {
                    // As with the sidewall table, each metric figure is the imperial one at the
                    // same position times about 0.0929, e.g. 225 gives 20.9.
                    if (pendentSpacing == "3.7") return new List<string>() { "8.4", "9.3" };
                    else if (pendentSpacing == "4.6") return new List<string>() { "12.1", "15.6", "18.6", "20.9" };
                    else throw new ArgumentException("Standard sprinkler spacing is not valid!");
                }
            case Enums.SprinklerType.ESFR:
                if (unit == Enums.Unit.imperial) return new List<string>() { "100" };
                else return new List<string>() { "9.3" };

            case Enums.SprinklerType.CMSA:

                if (unit == Enums.Unit.imperial)
                {
                    if (pendentSpacing == "12") return new List<string>() { "130","100" };
                    else if (pendentSpacing == "10") return new List<string>() { "100" };
                    else throw new ArgumentException("CMSA sprinkler spacing is not valid!");
                }
                else
                {
                    // The figures follow the imperial ones at the same positions, 130 and 100
                    // becoming 12.1 and 9.3.
                    if (pendentSpacing == "3.7") return new List<string>() { "12.1", "9.3" };
                    else if (pendentSpacing == "3") return new List<string>() { "9.3" };
                    else throw new ArgumentException("CMSA sprinkler spacing is not valid!");
                }

            case Enums.SprinklerType.Extended:
            case Enums.SprinklerType.Residential:
                return new List<string>();

            default: throw new ArgumentException(splrType.ToString() + " dose not have a coverage property");
        }
    }
}
