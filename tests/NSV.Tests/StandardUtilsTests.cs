using PelnoFen.Enums;
using StandardUtils;
using Xunit;

namespace NSV.Tests;

/// <summary>An obstruction as the callers hand it to the rules: a size and a kind.</summary>
public class Obstruction : IObstruction
{
    public double Width { get; set; }
    public double Depth { get; set; }
    public ObstructionType Type { get; set; }
}

// The rules read one static StandardData, so every test that sets it runs in this collection.
[Collection("StandardData")]
public class StandardUtilsTests
{
    // Each edition sends a soffit beside (or, for 13D and 13R, in front of) a sidewall head to its
    // own table for that head. The soffit is 1000 mm wide and 300 mm deep, the deflector 200 mm
    // below the ceiling: B = 100 mm.
    [Theory]
    [InlineData(StandardEdition._2013, StandardName.NFPA13, SprinklerType.StandardSpray, ObstructionType.AdjacentSoffit, "Table 8.7.5.1.4", 457.2)]
    [InlineData(StandardEdition._2013, StandardName.NFPA13D, SprinklerType.Residential, ObstructionType.FrontSoffit, "Table 8.2.5.5.2(a)", 3657.6)]
    [InlineData(StandardEdition._2013, StandardName.NFPA13R, SprinklerType.Residential, ObstructionType.FrontSoffit, "Table 6.4.6.3.7.2(a)", 3657.6)]
    [InlineData(StandardEdition._2016, StandardName.NFPA13, SprinklerType.StandardSpray, ObstructionType.AdjacentSoffit, "Table 8.7.5.1.4", 450)]
    [InlineData(StandardEdition._2019, StandardName.NFPA13, SprinklerType.StandardSpray, ObstructionType.AdjacentSoffit, "Table 11.3.6.1.4", 1200)]
    [InlineData(StandardEdition._2019, StandardName.NFPA13D, SprinklerType.Residential, ObstructionType.FrontSoffit, "Table 8.2.5.4.2(a)", 3600)]
    [InlineData(StandardEdition._2025, StandardName.NFPA13, SprinklerType.StandardSpray, ObstructionType.AdjacentSoffit, "Table 11.3.6.1.4(a)", 1200)]
    public void TheEditionPicksItsRule(StandardEdition edition, StandardName name, SprinklerType type,
        ObstructionType soffit, string table, double a)
    {
        Standard.SetStandardData(200, SprinklerOrientation.Sidewall, Unit.Metric, edition, name, type);
        var obstruction = new Obstruction { Width = 1000, Depth = 300, Type = soffit };

        var result = Standard.GetObstructionRule(obstruction, true);

        Assert.Equal(a, result.A);
        Assert.StartsWith(table + "\n", result.NFPA_Section);
    }

    // The same soffit beside an NFPA 13R sidewall head whose deflector is level with its bottom: B = 0 takes
    // the table's first row.
    [Fact]
    public void ASoffitLevelWithTheSidewallsDeflectorTakesTheFirstRow()
    {
        Standard.SetStandardData(300, SprinklerOrientation.Sidewall, Unit.Metric, StandardEdition._2019, StandardName.NFPA13R, SprinklerType.Residential);
        var obstruction = new Obstruction { Width = 1000, Depth = 300, Type = ObstructionType.AdjacentSoffit };

        var result = Standard.GetObstructionRule(obstruction, true);

        Assert.Equal(RuleType.BeamRuleTable, result.RuleType);
        Assert.Equal("Table 6.4.6.3.7.2(b)\nB = 0 mm\nA ≥ 450 mm", result.NFPA_Section);
    }

    // 002's beams under a pendent head: the rule measures B from 25 mm below the ceiling, then
    // ignores a narrow beam, takes (D - 200) + B for a middling one and the table for a wide one.
    [Theory]
    [InlineData(500, RuleType.CanIgnore, 0, "Fig 10.2.7.2(c)\nD ≤ 600 mm\nNo Protection required under obstruction!")]
    [InlineData(740, RuleType.CanMitigate, 640, "Fig 10.2.7.2(b) and A≥ (D-200) + B\nD = 740 mm\nB = 100 mm\nA ≥ (740- 200) + 100 mm\nA ≥ 640 mm")]
    [InlineData(1000, RuleType.BeamRuleTable, 600, "Table 10.2.7.2(b)\nB = 100 mm\nA ≥ 600 mm")]
    public void ABeamOverAPendentHeadGetsItsAValue(double width, RuleType rule, double a, string section)
    {
        Standard.SetStandardData(300, SprinklerOrientation.Pendent, Unit.Metric, StandardEdition._2022,
            StandardName.NFPA13, SprinklerType.StandardSpray);
        var beam = new Obstruction { Width = width, Depth = 125, Type = ObstructionType.StandardBeam };

        var result = Standard.GetObstructionRule(beam, false);

        Assert.Equal(rule, result.RuleType);
        Assert.Equal(a, result.A);
        Assert.Equal(section, result.NFPA_Section);
    }

    // A beam 25 mm deep over an ESFR or CMSA head, whose B is measured from 25 mm below the
    // ceiling: B = 0, the deflector level with the beam's bottom, takes the first row.
    [Theory]
    [InlineData(StandardEdition._2013, SprinklerType.ESFR, "Table 8.12.5.1.1\nB = 0 mm\nA ≥ 304.8 mm")]
    [InlineData(StandardEdition._2019, SprinklerType.CMSA, "Table 13.2.8.1.2\nB = 0 mm\nA ≥ 300 mm")]
    [InlineData(StandardEdition._2025, SprinklerType.ESFR, "Table 14.12.11.1.1(b)\nB = 0 mm\nA ≥ 300 mm")]
    public void ADeflectorLevelWithTheBeamsBottomTakesTheFirstRow(StandardEdition edition, SprinklerType type, string section)
    {
        Standard.SetStandardData(0, SprinklerOrientation.Pendent, Unit.Metric, edition, StandardName.NFPA13, type);
        var beam = new Obstruction { Width = 300, Depth = 25, Type = ObstructionType.StandardBeam };

        var result = Standard.GetObstructionRule(beam, false);

        Assert.Equal(RuleType.BeamRuleTable, result.RuleType);
        Assert.Equal(section, result.NFPA_Section);
    }

    // An extended-coverage pendent head over a 40 in wide beam 3 in deep: B = 2 in takes the
    // table's 3 ft row, as the metric row takes 900 mm.
    [Theory]
    [InlineData(StandardEdition._2016, "Table 8.8.5.1.2\nB = 2 in\nA ≥ 3 ft")]
    [InlineData(StandardEdition._2019, "Table 11.2.5.1.2\nB = 2 in\nA ≥ 3 ft")]
    public void AnExtendedCoveragePendentHeadTakesTheTablesRowInInches(StandardEdition edition, string section)
    {
        Standard.SetStandardData(0, SprinklerOrientation.Pendent, Unit.English, edition,
            StandardName.NFPA13, SprinklerType.ExtendedCoverage);
        var beam = new Obstruction { Width = 40, Depth = 3, Type = ObstructionType.Beam };

        var result = Standard.GetObstructionRule(beam, false);

        Assert.Equal(36, result.A);
        Assert.Equal(section, result.NFPA_Section);
    }

    // A standard spray sidewall head 4 in below the ceiling beside a soffit 6 in deep: B = 2 in
    // takes the 2013 table's 0.5 ft row, as the SI table gives 152.4 mm.
    [Fact]
    public void AStandardSpraySidewallHeadBesideAShallowSoffitKeepsHalfAFoot()
    {
        Standard.SetStandardData(4, SprinklerOrientation.Sidewall, Unit.English, StandardEdition._2013,
            StandardName.NFPA13, SprinklerType.StandardSpray);
        var soffit = new Obstruction { Width = 40, Depth = 6, Type = ObstructionType.AdjacentSoffit };

        var result = Standard.GetObstructionRule(soffit, true);

        Assert.Equal(6, result.A);
        Assert.Equal("Table 8.7.5.1.4\nB = 2 in\nA ≥ 0.5 ft", result.NFPA_Section);
    }

    // 019's small-room check: a standard spray room at 20.9 m² a head and 4.6 m spacing, up to
    // 74 m² (74.3 m² in 2013); the answer counts the heads the room needs. (019 sets standard
    // spray as Horizontal.)
    [Theory]
    [InlineData(StandardEdition._2013, 74.2, true, "3.3.6", "8.6.2.1.2.1", 4)]
    [InlineData(StandardEdition._2019, 60, true, "3.3.38", "10.2.4.1.2.1", 3)]
    [InlineData(StandardEdition._2019, 74.2, false, null, null, 0)]
    public void TheSmallRoomRuleCountsTheHeadsOfASmallRoom(StandardEdition edition, double squareMetres,
        bool applies, string compartment, string section, int heads)
    {
        Standard.SetStandardData(100, SprinklerOrientation.Pendent, Unit.Metric, edition,
            StandardName.NFPA13, SprinklerType.Horizontal);

        var rule = new SmallRoomRule(squareMetres * 1000000, "20.9", "4.6");

        Assert.Equal(applies, rule.IsApplicable);
        if (!applies)
        {
            Assert.Empty(rule.Result);
            return;
        }
        var text = rule.Result["Small Room Rule"];
        Assert.StartsWith($"The area of the room is {squareMetres} m².", text);
        Assert.Contains($"according to NFPA 13 {compartment},", text);
        Assert.EndsWith($"requirements of section {section}, the minimum number of sprinkler(s) to protect this room is :{heads}", text);
    }
}
