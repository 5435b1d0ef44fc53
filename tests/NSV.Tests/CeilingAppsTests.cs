using Autodesk.AutoCAD.ApplicationServices;
using CeilingApps;
using PelnoFen.Enums;
using StandardUtils;
using Xunit;

namespace NSV.Tests;

[Collection("StandardData")]
public class CeilingAppsTests
{
    // A sidewall head by a soffit, each calculator with the soffit kinds it spells (FrontSoffit and
    // AdjacentSoffit in NFPA13, Front and Adjacent in 13D and 13R), 2022 edition. Widths and depths
    // are mm, or in and ft for imperial; the deflector is 200 mm (4 in) below the ceiling.
    [Theory]
    [InlineData("13", SprinklerType.StandardSpray, ObstructionType.AdjacentSoffit, Unit.Metric, 1000, 300, 1200,
        "Table 11.3.6.1.4(a), B = 100 mm, A ≥ 1200 mm", "In accordance with Table 11.3.6.1.4(a), B = 100 mm, A ≥ 1200 mm, the minimum distance")]
    [InlineData("13", SprinklerType.StandardSpray, ObstructionType.FrontSoffit, Unit.Imperial, 20, 1.5, 0,
        "Fig 10.3.6.1.6, D ≤ 24 in and obstruction depth ≤ 24 in, No Protection required under obstruction!", "In accordance with Figure")]
    [InlineData("13D", SprinklerType.Residential, ObstructionType.Front, Unit.Metric, 1000, 300, 3600,
        "Table 8.2.5.4.2(a), B = 100 mm, A ≥ 3600 mm", "In accordance with Table 8.2.5.4.2(a), B = 100 mm, A ≥ 3600 mm, the minimum distance")]
    [InlineData("13D", SprinklerType.Residential, ObstructionType.Front, Unit.Metric, 1000, 150, 0,
        "Deflector below obstruction", "The sprinkler is installed below the soffit level")]
    [InlineData("13R", SprinklerType.Residential, ObstructionType.Adjacent, Unit.Metric, 1000, 300, 1200,
        "Table 6.4.6.3.7.2(b), B = 100 mm, A ≥ 1200 mm", "In accordance with Table 6.4.6.3.7.2(b), B = 100 mm, A ≥ 1200 mm, the minimum distance")]
    public void ACalculatorGivesTheSoffitClearance(string calculator, SprinklerType type, ObstructionType kind,
        Unit unit, double width, double depth, double aMillimetresOrInches, string message, string longMessage)
    {
        if (Application.DocumentManager.MdiActiveDocument == null) Application.DocumentManager.Add(null);
        var metric = unit == Unit.Metric;
        var name = calculator == "13" ? StandardName.NFPA13 : calculator == "13D" ? StandardName.NFPA13D : StandardName.NFPA13R;
        Standard.SetStandardData(metric ? 200 : 4, SprinklerOrientation.Sidewall, unit, StandardEdition.Year2022, name, type);
        var soffit = new Soffit { Type = kind, Width = width, Depth = depth };

        var result = calculator == "13" ? new NFPA13(soffit).Result
            : calculator == "13D" ? new NFPA13D(soffit).Result : new NFPA13R(soffit).Result;

        // A comes back in mm, or in ft for imperial.
        Assert.Equal(metric ? aMillimetresOrInches : aMillimetresOrInches / 12, result.AValue);
        Assert.Equal(message, result.Message);
        Assert.StartsWith(longMessage, result.LongMessage);
    }
}
