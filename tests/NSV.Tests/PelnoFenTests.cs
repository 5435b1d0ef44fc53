using PelnoFen.Enums;
using StandardUtils;
using Xunit;

namespace NSV.Tests;

[Collection("StandardData")]
public class PelnoFenTests
{
    // 002 and 019 set the unit as Unit.MM; the rules read it as Unit.Metric (the B line and the
    // 2022 table) and as Unit.SI (the 2013 table): each reads the length as millimetres.
    [Fact]
    public void AMetricLengthSetUnderOneSpellingIsReadAsMetricUnderTheOthers()
    {
        var soffit = new Obstruction { Width = 1000, Depth = 300, Type = ObstructionType.AdjacentSoffit };

        Standard.SetStandardData(200, SprinklerOrientation.Sidewall, Unit.MM, StandardEdition._2022,
            StandardName.NFPA13, SprinklerType.StandardSpray);
        var result2022 = Standard.GetObstructionRule(soffit, true);
        Standard.SetStandardData(200, SprinklerOrientation.Sidewall, Unit.MM, StandardEdition._2013,
            StandardName.NFPA13, SprinklerType.StandardSpray);
        var result2013 = Standard.GetObstructionRule(soffit, true);

        Assert.Equal("Table 11.3.6.1.4(a)\nB = 100 mm\nA ≥ 1200 mm", result2022.NFPA_Section);
        Assert.Equal(457.2, result2013.A);
    }
}
