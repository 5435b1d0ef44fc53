/*
 * Models one beam as a sprinkler obstruction: it classifies the beam, looks up its NFPA
 * obstruction rule, and builds the outline and face lines used for shadow checks. The constructor
 * sets the standard data, tests the beam against the walls already held in the Obstructions
 * singleton, and stores the rule; the over-wall case also writes it to the drawing as xdata. Per
 * sprinkler, IsSprinklerUnderMe may change the shared deflector setting before GetShadow runs.
 * GetShadow then calls IsSprinklerInNonPermittedZone, which stores the sprinkler's distance and,
 * for an under-beam sprinkler, a fresh rule. Only if the sprinkler is too close does GetShadow
 * compute a shadow clipped to the sprinkler's PCA.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using StandardUtils;
using System;
using System.Collections.Generic;
using Gile.AutoCAD.R20.Geometry;
using NSVLibUtils;
using Check = NSVLibUtils.Check;
using Welmebex = NSVLibUtils.Welmebex;
using Autodesk.AutoCAD.Runtime;
using PelnoFen.Enums;
using ShadowCalculator;
namespace AutomaticBeamRule.Models
{
    public class Beam : IObstruction, IPhysicalBarrier
    {
        public double Width { get; set; }
        public double Depth { get; set; }
        public Polyline CenterPolyline { get; set; }
        public ObstructionType Type { get; set; }
        public NFPAResult NFPAResult { get; private set; }
        /// <summary>
        /// The two face lines, built from the centre line's start and end points; wide and
        /// over-wall beams cast shadows from the nearer one.
        /// </summary>
        public (Polyline, Polyline) _beamBoundaries { get; set; }
        /// <summary>
        /// Closed outline around the centre line, used for under-beam tests, PCA selection and
        /// BeamRegion.
        /// </summary>
        public Polyline _beamPolyline { get; set; }
        public Region BeamRegion { get; set; }
        public NFPAResult UnderBeamNFPAResult { get; private set; }
        /// <summary>
        /// Set only by IsSprinklerInNonPermittedZone, so it holds the most recent sprinkler's
        /// distance to the beam face.
        /// </summary>
        public double DistanceToSprinkler { get; private set; }

        public bool IsBeamOverWall
        {
            // True when beam and wall share a stretch of line rather than just touching. From an
            // endpoint lying on a wall, it steps one unit along the beam (normalised direction)
            // and checks that the point is still on the wall. It then checks each wall segment
            // endpoint the same way against the beam. A bare crossing or end touch fails the
            // second test and moves on.
            get
            {
                var obs = Obstructions.GetInstance();
                // Only vertices 0 and 1 are read, so the beam is treated as a single segment.
                var dirVector = CenterPolyline.GetPoint3dAt(0).GetVectorTo(CenterPolyline.GetPoint3dAt(1)).GetNormal();

                foreach (var wall in obs.Walls)
                {
                    if (Check.IsPointOnPolyline(wall.CenterPolyline, CenterPolyline.GetPoint3dAt(0)))
                    {
                        if (Check.IsPointOnPolyline(wall.CenterPolyline, CenterPolyline.GetPoint3dAt(0).Add(dirVector)))
                        {
                            return true;
                        }
                        else continue;
                    }
                    if (Check.IsPointOnPolyline(wall.CenterPolyline, CenterPolyline.GetPoint3dAt(1)))
                    {
                        if (Check.IsPointOnPolyline(wall.CenterPolyline, CenterPolyline.GetPoint3dAt(1).Add(-dirVector)))
                        {
                            return true;
                        }
                        else continue;
                    }
                    // Catches a wall overlapping the middle of the beam, where neither beam
                    // endpoint lies on the wall.
                    for (int i = 0; i < wall.CenterPolyline.NumberOfVertices - 1; i++)
                    {
                        var segment = wall.CenterPolyline.GetLineSegmentAt(i);
                        var dir = segment.StartPoint.GetVectorTo(segment.EndPoint).GetNormal();
                        if (Check.IsPointOnPolyline(CenterPolyline, segment.StartPoint))
                        {
                            if (Check.IsPointOnPolyline(CenterPolyline, segment.StartPoint.Add(dir)))
                            {
                                return true;
                            }
                            else continue;
                        }
                        if (Check.IsPointOnPolyline(CenterPolyline, segment.EndPoint))
                        {
                            if (Check.IsPointOnPolyline(CenterPolyline, segment.EndPoint.Add(-dir)))
                            {
                                return true;
                            }
                            else continue;
                        }
                    }
                }
                return false;
            }
        }
        /// <summary>
        /// Rule lookup and xdata write for a beam that overlaps a wall; the centre polyline must
        /// belong to the drawing, since it is reopened by ObjectId for write.
        /// </summary>
        public void SetBeamOverWallProperties()
        {
            using (Transaction tr = Application.DocumentManager.MdiActiveDocument.TransactionManager.StartTransaction())
            {
                Type = ObstructionType.BeamOverWall;
                // The rule is looked up for half the width. Width itself, and the width written to
                // xdata, stay the drawn width, so a beam read back is not halved again.
                Width /= 2;
                NFPAResult = Standard.GetObstructionRule(this, false);
                Width *= 2;
                if (NFPAResult.RuleType != RuleType.OutOfRules)
                {
                    string nfpaUnit = "mm";
                    int inchLimitDivision = 1;
                    if (InputData.Unit == Unit.Inch)
                    {
                        nfpaUnit = "ft";
                        inchLimitDivision = 12;
                    }
                    // In inch mode the distance is divided by 12 and labelled ft: 30 in gives
                    // "Current A: 2.5 ft". Called from the constructor, DistanceToSprinkler still
                    // holds its default of 0.
                    NFPAResult.NFPA_Section += $"\nCurrent A: {DistanceToSprinkler / inchLimitDivision} {nfpaUnit}";
                }
                var xdataValues = new Dictionary<string, string>
                {
                    { "type", Type.ToString() },
                    { "avalue", NFPAResult.A.ToString()},
                    { "NFPA Reference", NFPAResult.NFPA_Section},
                    { "width", Width.ToString()},
                    { "depth", Depth.ToString()}
                };
                var beam = tr.GetObject(CenterPolyline.ObjectId, OpenMode.ForWrite) as Polyline;
                XDataUtil.SetXdata(tr, beam, "BeamRuleApp", xdataValues);
                tr.Commit();
            }
        }
        public Beam(double width, double height, Polyline pl)
        {
            // Refreshes the standard from the current input before any rule lookup, so a deflector
            // changed by an earlier IsSprinklerUnderMe is replaced.
            Standard.SetStandardData(InputData.DeflectorToCeiling, InputData.SprinklerOrientation, InputData.Unit, InputData.StandardEdition, InputData.StandardName, InputData.SprinklerType);
            Width = width;
            Depth = height;
            CenterPolyline = pl;

            // Walls must already be in Obstructions here, or the beam is always classed by width
            // alone.
            if (IsBeamOverWall) SetBeamOverWallProperties();
            else SetBeamProperties();

            // Geometry uses only the start and end points, so any middle vertices of the centre
            // polyline are ignored.
            var lines = CreateOffset.AsLine(new Line(CenterPolyline.StartPoint, CenterPolyline.EndPoint), width);
            var boundary1 = new Polyline();
            boundary1.AddVertexAt(0, lines[0].StartPoint.Convert2d(), 0, 0, 0);
            boundary1.AddVertexAt(1, lines[0].EndPoint.Convert2d(), 0, 0, 0);
            var boundary2 = new Polyline();
            boundary2.AddVertexAt(0, lines[1].StartPoint.Convert2d(), 0, 0, 0);
            boundary2.AddVertexAt(1, lines[1].EndPoint.Convert2d(), 0, 0, 0);
            _beamBoundaries = (boundary1, boundary2);
            _beamPolyline = CreateOffset.AsPolylineAroundLine(new Line(CenterPolyline.StartPoint, CenterPolyline.EndPoint), width / 2);
            BeamRegion = Welmebex.Utilities.ToRegion(_beamPolyline);
        }
        private void SetBeamProperties()
        {
            Type = DetermineBeamType(Width);
            NFPAResult = Standard.GetObstructionRule(this, false);
        }

        private bool IsSprinklerInNonPermittedZone(Point3d sprinklerPosition, bool sprinklerUnderBeam)
        {
            // Distance from the sprinkler to the beam face, rounded to 0.1. For a 300 wide beam
            // with the sprinkler 450 from the centre line: 450 - 150 = 300. For a sprinkler under
            // the beam, it is negative.
            var dist = Math.Round(CenterPolyline.GetClosestPointTo(sprinklerPosition, false).DistanceTo(sprinklerPosition) - Width / 2, 1);
            DistanceToSprinkler = dist;
            if (!sprinklerUnderBeam)
            {
                // OutOfRules always counts as non-permitted; NfpaSection18 always counts as
                // permitted; otherwise the sprinkler is too close when its distance is under A.
                if (NFPAResult.RuleType == RuleType.OutOfRules)
                    return true;
                if (NFPAResult.RuleType == RuleType.NfpaSection18)
                    return false;
                return dist < NFPAResult.A;
            }

            // Looked up again because IsSprinklerUnderMe has replaced the standard data with the
            // under-beam deflector distance.
            UnderBeamNFPAResult = Standard.GetObstructionRule(this, false);
            if (UnderBeamNFPAResult.RuleType == RuleType.OutOfRules)
                return true;
            if (UnderBeamNFPAResult.RuleType == RuleType.NfpaSection18)
                return false;

            return dist < UnderBeamNFPAResult.A;
        }

        public bool IsSprinklerUnderMe(Point3d sprinklerPosition)
        {
            // A side effect changes shared state: the global InputData and Standard get a
            // deflector just below the beam, which later rule lookups use. For example, a 400 mm
            // deep beam gives 425 mm, and a 10 in deep beam gives 11 in.
            if (Check.IsPointInside(_beamPolyline, sprinklerPosition))
            {
                int offset = InputData.Unit == Unit.Metric ? 25 : 1;
                InputData.UnderBeamDeflector = Depth + offset;

                Standard.SetStandardData(InputData.UnderBeamDeflector, InputData.SprinklerOrientation, InputData.Unit, InputData.StandardEdition, InputData.StandardName, InputData.SprinklerType);
                return true;
            }
            else return false;
        }
        private ObstructionType DetermineBeamType(double width)
        {
            double criticalwidth;

            if (InputData.SprinklerType == SprinklerType.OpenSprinkler || InputData.SprinklerType == SprinklerType.OpenShower)
                criticalwidth = InputData.Unit == Unit.Metric ? 600 : 24;
            else
                criticalwidth = InputData.Unit == Unit.Metric ? 1200 : 48;

            // The test is strict: a beam exactly at the critical width, for example 1200 mm with
            // standard sprinklers, stays StandardBeam.
            if (width > criticalwidth)
                return ObstructionType.WideBeam;

            return ObstructionType.StandardBeam;
        }
        public Region GetShadow(Sprinkler sprinkler)
        {
            if (!IsSprinklerInNonPermittedZone(sprinkler.Position, sprinkler.IsUnderBeam.Item1)) return null;

            // Returns null when the sprinkler is allowed where it is, or when the shadow is
            // missing or has zero area.
            var shadow = ShadowUtils.Calculate(DetermindBeamEdgeForShadowCalculation(sprinkler.Position), sprinkler.Position, sprinkler.PCA.Polyline, false);

            if (shadow == null) return null;
            if (shadow.Area == 0) return null;

            // BooleanOperation changes the region it is given, so a clone keeps the PCA's own
            // region intact.
            shadow.BooleanOperation(BooleanOperationType.BoolIntersect, sprinkler.PCA.Region.Clone() as Region);
            return shadow;
        }
        private Polyline DetermindBeamEdgeForShadowCalculation(Point3d position)
        {
            if (Type == ObstructionType.WideBeam || Type == ObstructionType.BeamOverWall)
            {
                var dist1 = _beamBoundaries.Item1.GetClosestPointTo(position, false).DistanceTo(position);
                var dist2 = _beamBoundaries.Item2.GetClosestPointTo(position, false).DistanceTo(position);
                // On a tie the first face line is used.
                return dist1 <= dist2 ? _beamBoundaries.Item1 : _beamBoundaries.Item2;
            }

            return CenterPolyline;
        }
    }
}
