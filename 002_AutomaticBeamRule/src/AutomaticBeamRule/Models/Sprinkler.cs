/*
 * Models one pendent sprinkler: it picks an ordinary or intermediate block, tracks its protection
 * area (PCA) and works out which parts of that area are blocked. Setting Position first checks NSV
 * object zones. A restricted hit rejects the move; otherwise the PCA and block move, and the
 * beams, columns and walls near the PCA are reloaded. The setter also records the beam the
 * sprinkler sits under, if any. Reading CoveredRegion rebuilds UncoveredRegion from column, beam,
 * wall and object shadows, then removes it, the wall shadow and the column footprints from a copy
 * of the PCA region. The beam step also rebuilds BeamLables and BeamInfo, so those are only
 * current after CoveredRegion has been read.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using AutomaticBeamRule.ObstructionObjects;
using GardaVik;
using GardaVik.Objects;
using PelnoFen.Enums;
using NSVLibUtils;
using NSVLibUtils.Welmebex;
using ShadowCalculator;
using System;
using System.Collections.Generic;
using System.Linq;
using StandardUtils;


namespace AutomaticBeamRule.Models;


public class Sprinkler : IObjectSprinkler
{
    /// <summary>
    /// Maps each label text such as "Beam 2" to its NFPA text; GetBeamShadowRegion replaces it on
    /// every CoveredRegion read.
    /// </summary>
    public Dictionary<string, string> BeamInfo { get; private set; } = [];
    public List<DBText> BeamLables { get; private set; } = [];

    /// <summary>
    /// Item1 tells whether the position lies under a beam and Item2 holds that beam; the setter
    /// resets it to (false, null) on every accepted move.
    /// </summary>
    public (bool, Beam) IsUnderBeam { get; private set; } = (false, null);

    /// <summary>
    /// Obstruction lists for the current PCA, filled by the Position setter and empty until a
    /// position is first accepted.
    /// </summary>
    public List<Beam> _beams = [];

    public List<Column> _columns = [];
    public List<Wall> _walls = [];

    public Region WallShadow { get; private set; } = new Region();
    public PCA PCA;
    /// <summary>
    /// Used only to format beam distances: imperial divides by 12 and labels in ft, so a distance
    /// of 54 shows as 4.5 ft, while metric shows the raw value in mm.
    /// </summary>
    private string _unit = "mm";
    private double _unitFactor = 1;
    /// <summary>
    /// InputData block, scale and unit settings are read once here, so later changes to them do not
    /// reach an existing instance.
    /// </summary>
    public Sprinkler()
    {

        OrdinaryBlockRef = new BlockReference(Point3d.Origin, InputData.PendentBlock.OrdinaryBlock)
        {
            ScaleFactors = new Scale3d(InputData.BlockScale)
        };
        IntermidiateBlockRef = new BlockReference(Point3d.Origin, InputData.PendentBlock.IntermidiateBlock)
        {
            ScaleFactors = new Scale3d(InputData.BlockScale)
        };
        BlockReference = this.OrdinaryBlockRef;
        PCA = new PCA();
        _unitFactor = 1;

        if (InputData.Unit == Unit.Imperial)
        {
            _unit = "ft";
            _unitFactor = 12;
        }
    }


    public string NFPARef { get; private set; }


    public BlockReference BlockReference { get; set; }

    public Point3d Position
    {
        get
        {
            return BlockReference.Position;
        }

        set
        {
            // A restricted-zone hit rejects the move: the PCA, block position and obstruction
            // lists keep their old values.
            if (CalculateObjectZones(value))
            {
                var msg = this.NSVObject.Message;
                return;
            }




            // The PCA moves before the obstruction queries because each query is made against the
            // PCA at its new position.
            PCA.Position = value;
            BlockReference.Position = value;



            var obstructions = Obstructions.GetInstance();
            _beams = obstructions.GetBeamsInPCA(PCA);
            _columns = obstructions.GetColumnsInPCA(PCA);
            _walls = obstructions.GetIntersectingWallsWithPCA(PCA);

            IsUnderBeam = (false, null);
            // Stops at the first beam that reports the sprinkler under it, so where beams overlap
            // the earliest one in _beams wins.
            foreach (var beam in _beams)
            {
                if (beam.IsSprinklerUnderMe(BlockReference.Position))
                {
                    IsUnderBeam = (true, beam);
                    return;
                }
                else
                {
                    IsUnderBeam = (false, null);
                }
            }
        }
    }

    public Region CoveredRegion
    {
        get
        {
            // Works on a clone so the subtractions below leave the PCA region itself unchanged.
            var region = PCA.Region.Clone() as Region;
            // This also refreshes WallShadow, BeamLables and BeamInfo, so it must run before
            // WallShadow is read below.
            SetUncoveredRegion();

            if (UncoveredRegion.Area > 0)
            {
                region.BooleanOperation(BooleanOperationType.BoolSubtract, UncoveredRegion.Clone() as Region);
            }

            // Wall shadow is removed here on its own because SetUncoveredRegion takes it out of
            // the uncovered area instead of adding it.
            if (WallShadow != null && WallShadow.Area > 0)
            {
                region.BooleanOperation(BooleanOperationType.BoolSubtract, WallShadow.Clone() as Region);
            }


            // Column footprints are removed last, so the area under a column never counts as
            // covered.
            var column_sections = ColumnSections;
            if (column_sections.Area > 0)
            {
                region.BooleanOperation(BooleanOperationType.BoolSubtract, column_sections.Clone() as Region);
            }


            return region;
        }
    }

    /// <summary>
    /// Union of the section regions of the columns in the PCA; with no columns it is an empty
    /// Region, so callers test Area rather than null.
    /// </summary>
    public Region ColumnSections
    {
        get
        {
            var region = new Region();

            if (_columns.Count > 0)
            {
                foreach (var col in _columns)
                {
                    region.BooleanOperation(BooleanOperationType.BoolUnite, col.SectionRegion);
                }
            }

            return region;
        }
    }

    /// <summary>
    /// Each CoveredRegion read recomputes every shadow; null is returned when the covered area is
    /// zero.
    /// </summary>
    public Hatch CoveredHatch
    {
        get
        {
            if (CoveredRegion.Area == 0)
                return null;
            return CoveredRegion.ToHatch(150, 70);
        }
    }

    /// <summary>
    /// Null until SetUncoveredRegion first runs through a CoveredRegion read.
    /// </summary>
    public Region UncoveredRegion { get; private set; }

    public Hatch UncoveredHatch
    {
        get
        {
            if (UncoveredRegion == null || UncoveredRegion.Area == 0)
                return null;

            return UncoveredRegion.ToHatch(240, 70);
        }
    }

    /// <summary>
    /// When the under-beam deflector distance exceeds the NFPA maximum, GetBeamShadowRegion treats
    /// the whole PCA outside the beam above the sprinkler as shadow.
    /// </summary>
    private bool _onlyUnderBeamIsProtected => InputData.UnderBeamDeflector > InputData.MaxAsPerNFPA;
    public bool IsInIntermediate { get; private set; }
    public bool IsInRestricted { get; private set; }
    public NSVObject NSVObject { get; private set; }
    public BlockReference IntermidiateBlockRef { get; private set; }

    public BlockReference OrdinaryBlockRef { get; private set; }

    /// <summary>
    /// Gives the under-beam deflector distance while IsUnderBeam holds, and the ceiling distance
    /// otherwise; the setter discards its value.
    /// </summary>
    public virtual double DeflectorFromCeiling
    {
        get
        {
            if (!IsUnderBeam.Item1)
            {
                return InputData.DeflectorToCeiling;
            }
            return InputData.UnderBeamDeflector;
        }

        set { }
    }


    /// <summary>
    /// Returns a fresh Sprinkler built from the current InputData; the position, obstruction lists
    /// and regions of this instance are not carried over.
    /// </summary>
    public object Clone()
    {
        return new Sprinkler();
    }

    /// <summary>
    /// Keeps the obstruction objects in the PCA window that ShadowEligablity accepts for the
    /// current deflector distance, and computes each one's shadow from the position and the PCA
    /// outline.
    /// </summary>
    private Dictionary<ObstructionObject, Region> CalculateObjectShadow()
    {
        var objects = ObstructionObjectCollection
            .GetObjectsInWindows(PCA.Polyline, Position).Where(
                item =>
                {
                    return ShadowEligablity.IsEligibleItem(item,
                    DeflectorFromCeiling, this);
                });

        var shadowDictionary = new Dictionary<ObstructionObject, Region>();
        foreach (var obstructionObject in objects)
        {
            var shadow = ObjectShadowCalculator.GetObjectShadow(obstructionObject.objEntity, Position, PCA.Polyline, obstructionObject.IsCircle);
            // Dictionary.Add throws on a duplicate key, so an object returned twice by the window
            // query raises here.
            shadowDictionary.Add(obstructionObject, shadow);
        }

        return shadowDictionary;
    }

    /// <summary>
    /// Builds the uncovered area anew: column and beam shadows are united, wall shadow is removed,
    /// and then object shadows are added.
    /// </summary>
    protected virtual void SetUncoveredRegion()
    {
        UncoveredRegion = new Region();

        if (GetColumnShadowRegion() is Region columnShadows)
        {
            UncoveredRegion.BooleanOperation(BooleanOperationType.BoolUnite, columnShadows);
        }

        if (GetBeamShadowRegion() is Region beamShadow)
        {
            UncoveredRegion.BooleanOperation(BooleanOperationType.BoolUnite, beamShadow);
        }

        // GetWallShadows must run before WallShadow is tested; it sets WallShadow to null when no
        // wall casts a shadow.
        GetWallShadows();
        if (WallShadow != null)
        {
            // Subtracting here keeps wall shadow out of UncoveredHatch, while CoveredRegion still
            // excludes it.
            UncoveredRegion.BooleanOperation(BooleanOperationType.BoolSubtract, WallShadow.Clone() as Region);
        }


        var shadowDictionary = CalculateObjectShadow();
        if (shadowDictionary == null)
        {
            return;
        }

        foreach (var obj in shadowDictionary.Keys)
        {
            // Only objects with a non-null calculation zone that contains the sprinkler position
            // add their shadow.
            if (!obj.CalculationZone.IsNullZone && NSVLibUtils.Check.IsPointInside(obj.CalculationZone.ZoneRegion, Position))
            {
                UncoveredRegion.BooleanOperation(BooleanOperationType.BoolUnite, shadowDictionary[obj]);
            }
        }
    }

    /// <summary>
    /// Unites the shadows of every wall that crosses the PCA and skips null or empty results.
    /// </summary>
    private void GetWallShadows()
    {
        var totalWallShadow = new Region();

        foreach (var item in _walls)
        {
            var wallShadow = ShadowUtils.Calculate(item.CenterPolyline, Position, PCA.Polyline, false);
            if (wallShadow == null || wallShadow.Area == 0) continue;
            totalWallShadow.BooleanOperation(BooleanOperationType.BoolUnite, wallShadow.Clone() as Region);
        }

        WallShadow = totalWallShadow;

        if (totalWallShadow.Area == 0)
            WallShadow = null;
    }


    /// <summary>
    /// Only columns whose ShadowZone contains the position cast a shadow; the union is clipped to
    /// the PCA and the column footprints are cut out, since CoveredRegion removes those separately.
    /// </summary>
    private Region GetColumnShadowRegion()
    {
        if (_columns.Count == 0) return null;

        var totalColumnShadow = new Region();

        foreach (var item in _columns)
        {
            if (Check.IsPointInside(item.ShadowZone, Position))
            {
                totalColumnShadow.BooleanOperation(
                BooleanOperationType.BoolUnite,
                ShadowUtils.Calculate(item.CenterPolyline, Position, PCA.Polyline, false));
            }
        }

        totalColumnShadow.BooleanOperation(BooleanOperationType.BoolIntersect, PCA.Region.Clone() as Region);
        totalColumnShadow.BooleanOperation(BooleanOperationType.BoolSubtract, ColumnSections.Clone() as Region);

        // Null instead of an empty region tells SetUncoveredRegion to skip the union.
        if (totalColumnShadow.Area > 0)
            return totalColumnShadow;

        return null;
    }

    /// <summary>
    /// Returns the united shadow of the beams in the PCA and, as a side effect, rebuilds BeamLables
    /// and BeamInfo with matching "Beam n" keys. Each label sits at the point of its beam's
    /// centreline closest to the sprinkler, with a text height of one fiftieth of the current
    /// viewsize.
    /// </summary>
    private Region GetBeamShadowRegion()
    {
        if (_beams.Count == 0)
        {
            BeamLables = [];
            BeamInfo = [];
            return null;
        }

        Region totalBeamShadow = new Region();
        BeamLables = [];
        // The beam above the sprinkler is labelled "Beam 1" and casts no shadow itself; the other
        // beams are numbered from 2.
        if (IsUnderBeam.Item1)
        {
            var labelO = new DBText
            {
                TextString = "Beam 1",
                Position = IsUnderBeam.Item2.
                              CenterPolyline.GetClosestPointTo(Position, false),
                Height = (double)Application.GetSystemVariable("viewsize") / 50.0
            };
            BeamLables.Add(labelO);

            int i = 1;
            // Taken when, for example, UnderBeamDeflector is 500 and MaxAsPerNFPA is 450. The
            // other beams are then neither labelled nor described.
            if (_onlyUnderBeamIsProtected)
            {
                BeamInfo = new Dictionary<string, string>()
                {
                    { "Beam 1", $"Def to Ceiling: {InputData.UnderBeamDeflector} is greater than the Max as Per NFPA ({InputData.MaxAsPerNFPA}) which has been entered in the form " }
                };

                var region = this.PCA.Region.Clone() as Region;
                region.BooleanOperation(BooleanOperationType.BoolSubtract, IsUnderBeam.Item2.BeamRegion.Clone() as Region);
                return region;
            }

            BeamInfo = new Dictionary<string, string>()
            {
                { "Beam 1", $"Def to Ceiling ({InputData.UnderBeamDeflector} {_unit}) ≤ Max as Per NFPA {InputData.MaxAsPerNFPA} {_unit}" }
            };

            foreach (var item in _beams)
            {
                if (item == IsUnderBeam.Item2)
                {
                    continue;
                }
                var beamShadow = item.GetShadow(this);
                if (beamShadow != null)
                {
                    totalBeamShadow.BooleanOperation(BooleanOperationType.BoolUnite, beamShadow);
                }
                // i counts labels rather than loop passes, so the skipped beam leaves no gap in
                // the numbering.
                i++;
                labelO = new DBText
                {
                    TextString = $"Beam {i}",
                    Position = item.
                                    CenterPolyline.GetClosestPointTo(Position, false),
                    Height = (double)Application.GetSystemVariable("viewsize") / 50.0
                };
                BeamLables.Add(labelO);
                var beamNFPARef = item.NFPAResult.NFPA_Section;
                // Distance A is appended for every rule type except these two; it is divided by
                // _unitFactor and rounded to one decimal.
                if (item.NFPAResult.RuleType != RuleType.ObstructionHeightLessThan450_8_6_4_3_2
                  && item.NFPAResult.RuleType != RuleType.MaxHorizontalDistance38_8_6_1_2_1)
                {
                    beamNFPARef += $"\nCurrent A: {Math.Round(item.DistanceToSprinkler / _unitFactor, 1)} {_unit}";
                }

                // Keys stay unique because i rises once for each added beam; Add would throw on a
                // repeated label.
                BeamInfo.Add(labelO.TextString, "NFPA Ref: " + beamNFPARef);
            }

        }
        else
        {
            // When not under a beam, every beam casts its shadow and the beams are numbered from 1
            // in _beams order.
            BeamInfo = [];
            int i = 1;
            foreach (var item in this._beams)
            {
                var beamShadow = item.GetShadow(this);
                if (beamShadow != null)
                {
                    totalBeamShadow.BooleanOperation(BooleanOperationType.BoolUnite, beamShadow);
                }

                var label = new DBText
                {
                    Position = item.
                                    CenterPolyline.GetClosestPointTo(Position, false),
                    TextString = "Beam " + i++,
                    Height = (double)Application.GetSystemVariable("viewsize") / 50.0
                };
                BeamLables.Add(label);


                var beamNFPARef = item.NFPAResult.NFPA_Section;
                if (item.NFPAResult.RuleType != RuleType.ObstructionHeightLessThan450_8_6_4_3_2
                    && item.NFPAResult.RuleType != RuleType.MaxHorizontalDistance38_8_6_1_2_1)
                {
                    beamNFPARef += $"\nCurrent A: {Math.Round(item.DistanceToSprinkler / _unitFactor, 1)} {_unit}";
                }

                BeamInfo.Add(label.TextString, "NFPA Ref: " + beamNFPARef);
            }
        }

        // Null when no beam casts any shadow, so SetUncoveredRegion skips the union.
        if (totalBeamShadow.Area == 0)
            return null;

        return totalBeamShadow;
    }

    /// <summary>
    /// Moves the sprinkler to newPoint through the Position setter, which reloads _columns for that
    /// point, then tests whether the point lies on or inside each column outline. On a hit the old
    /// position is restored; on a miss the sprinkler stays at newPoint. If newPoint is restricted,
    /// the setter rejects it and the test uses the unchanged position.
    /// </summary>
    public bool IsInsideColumn(Point3d newPoint)
    {
        var originalPosition = this.Position;
        Position = newPoint;
        foreach (var column in this._columns)
        {
            if (Check.IsPointOnPolyline(column.CenterPolyline, this.Position))
            {
                Position = originalPosition;
                return true;
            }
            if (Check.IsPointInside(column.CenterPolyline, this.Position))
            {
                Position = originalPosition;
                return true;
            }
        }

        return false;
    }

    /// <summary>
    /// Returns true only for a restricted zone; an intermediate hit swaps in the intermediate block
    /// while the search goes on for a restricted zone, and an exception counts as no hit.
    /// </summary>
    protected bool CalculateObjectZones(Point3d position)
    {
        IsInIntermediate = false;
        IsInRestricted = false;
        this.NSVObject = null;
        // blockRef starts as the current block, so when no zone matches, the block stays as it
        // was.
        var blockRef = BlockReference;
        try
        {
            var objects = NSVObjectCollection.GetInstance().TotalNSVObjects;

            if (objects == null) return false;

            foreach (INSVObject obj in objects)
            {
                // If the point misses an object's restricted region, that object's intermediate
                // region is tested next; a restricted hit returns at once and leaves
                // BlockReference unchanged.
                if (obj.Zone.RestrictedRegion.Area > 0
                    && Check.IsPointInside(obj.Zone.RestrictedRegion, position))
                {
                    IsInRestricted = true;
                    this.NSVObject = (NSVObject)obj;

                    return true;
                }
                else if (obj.Zone.IntermediateRegion is not null && obj.Zone.IntermediateRegion.Area > 0)
                {
                    if (Check.IsPointInside(obj.Zone.IntermediateRegion, position))
                    {
                        IsInIntermediate = true;
                        this.NSVObject = (NSVObject)obj;

                        blockRef = this.IntermidiateBlockRef;
                    }
                    else if (!IsInIntermediate)
                    {
                        // A miss here sets the ordinary block again, unless an earlier object
                        // already switched to the intermediate block.
                        blockRef = this.OrdinaryBlockRef;
                    }
                }
            }
        }
        catch (Exception)
        {
            // On an exception the block chosen so far is still applied, and the move is allowed.
            BlockReference = blockRef;
            return false;
        }

        BlockReference = blockRef;
        return false;
    }

    /// <summary>
    /// Shadow of a single entity as seen from the current position against the PCA outline; the
    /// call is told whether the entity is a Circle.
    /// </summary>
    public Region CalculateShadow(Entity objectEntity)
    {


        return ObjectShadowCalculator.GetObjectShadow(objectEntity, Position, PCA.Polyline, objectEntity is Circle);
    }
}
