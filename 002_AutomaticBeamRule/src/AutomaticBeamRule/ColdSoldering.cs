/*
 * Flags earlier-placed sprinklers that sit within the cold-soldering distance of a new sprinkler
 * and have a clear line of sight to it. The constructor reads each existing sprinkler's stored
 * deflector-to-ceiling value from its BeamRuleApp XData once. FindCriticalSprinklers then filters
 * those sprinklers by distance and by that value, draws a test line to each one, and keeps those
 * whose line crosses no wall, column or deep beam. The flagged sprinklers come back in Result as
 * unsaved circle and text entities, and each call replaces that list.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using AutomaticBeamRule.Models;
using PelnoFen;
using NSVLibUtils;
using System;
using System.Collections.Generic;

namespace AutomaticBeamRule
{
    public class ColdSoldering
    {
        public List<Entity> Result { get; set; } = new List<Entity>();
        private Document _doc = Application.DocumentManager.MdiActiveDocument;
        private Dictionary<BlockReference, double> _previousUnderBeamSprinklers = new Dictionary<BlockReference, double>();
        private Dictionary<BlockReference, double> _previousfreeSprinklers = new Dictionary<BlockReference, double>();
        /// <summary>
        /// Keyed by block reference, with the stored deflector-to-ceiling value;
        /// FindCriticalSprinklers reads only this combined dictionary.
        /// </summary>
        private Dictionary<BlockReference, double> _totalPreviousSprinklers = new Dictionary<BlockReference, double>();
        public ColdSoldering(ObjectIdCollection existingSprinklerIds = null)
        {
            // Uses the caller's open top transaction instead of starting one, so the constructor
            // must run inside an active transaction.
            Transaction transaction = _doc.Database.TransactionManager.TopTransaction;
            if (existingSprinklerIds == null)
            {
                existingSprinklerIds = SprinklerSelector.SelectTotalExisting();
            }
            foreach (ObjectId oid in existingSprinklerIds)
            {
                BlockReference br = transaction.GetObject(oid, OpenMode.ForRead) as BlockReference;
                try
                {
                    double deftocurrent;
                    // Sprinklers without a numeric deftoceiling entry are skipped. A missing or
                    // malformed IsUnderBeam value, or any other exception, is swallowed and also
                    // leaves that sprinkler out.
                    if (double.TryParse(XDataUtil.ReadXData(transaction, oid, "BeamRuleApp", "deftoceiling"), out deftocurrent))
                    {
                        if (bool.Parse(XDataUtil.ReadXData(transaction, oid, "BeamRuleApp", "IsUnderBeam")))
                        {
                            _previousUnderBeamSprinklers.Add(br, deftocurrent);
                        }
                        else
                        {
                            _previousfreeSprinklers.Add(br, deftocurrent);
                        }

                        _totalPreviousSprinklers.Add(br, deftocurrent);
                    }
                }
                catch (Exception)
                {
                }
            }
        }

        public void FindCriticalSprinklers(Sprinkler currentSprinkler)
        {
            this.Result = new List<Entity>();
            // The marker radius follows the current block's X scale: a scale of 1 gives 120, and
            // 0.5 gives 60.
            double radious = 120 * currentSprinkler.BlockReference.ScaleFactors.X;

            List<Entity> barriers = new List<Entity>();

            foreach (Wall wall in currentSprinkler._walls)
            {
                barriers.Add(wall.CenterPolyline);
            }
            foreach (var column in currentSprinkler._columns)
            {
                barriers.Add(column.CenterPolyline);
            }
            // Only beams at least this deep count as barriers, and only old sprinklers whose
            // stored value reaches this limit are considered. The limit depends on whether the
            // current sprinkler is under a beam.
            double upperLimitToCheck = currentSprinkler.IsUnderBeam.Item1 ? InputData.UnderBeamDeflector : InputData.DeflectorToCeiling;
            foreach (Beam beam in currentSprinkler._beams)
            {
                if (beam.Depth >= upperLimitToCheck)
                {
                    barriers.Add(beam._beamPolyline);
                }
            }
            List<BlockReference> closePreviousSprinkler = new List<BlockReference>();
            foreach (var oldSprunkler in _totalPreviousSprinklers)
            {
                if (currentSprinkler.Position.DistanceTo(oldSprunkler.Key.Position) <= InputData.ColdSolderingDistance
                    && oldSprunkler.Value >= upperLimitToCheck)
                {
                    closePreviousSprinkler.Add(oldSprunkler.Key);
                }
            }
            double viewHeight = (double)Application.GetSystemVariable("viewsize");
            foreach (var oldSprinkler in closePreviousSprinkler)
            {
                Line testLine = new Line(currentSprinkler.Position, oldSprinkler.Position);
                // A zero-length line means the old sprinkler shares the current position, such as
                // the current sprinkler itself, so it is never flagged.
                if (testLine.Length != 0 && !DoseLineBreakObstacle(testLine, barriers)) AddToResult(oldSprinkler.Position, radious, viewHeight);
            }
        }

        private void AddToResult(Point3d position, double radious, double viewHeight)
        {
            Circle circle = new Circle
            {
                Radius = radious,
                Center = position
            };
            circle.ColorIndex = 2;
            this.Result.Add(circle);
            DBText text = new DBText();
            text.TextString = "CS";
            // With a view height of 700, the label is 14 high and starts 10 left of and 10 below
            // the circle centre, with Z forced to 0.
            text.Position = new Point3d(circle.Center.X - viewHeight / 70, circle.Center.Y - viewHeight / 70, 0);
            text.Height = viewHeight / 50;
            this.Result.Add(text);
        }

        private bool DoseLineBreakObstacle(Line connectorLine, List<Entity> obstructions)
        {
            foreach (Entity obstruction in obstructions)
            {
                Point3dCollection pt3c = new Point3dCollection();
                // OnBothOperands counts only points that lie on both the finite segment and the
                // obstruction. The first crossing found, including a touch at an end, ends the
                // search.
                connectorLine.IntersectWith(obstruction, Intersect.OnBothOperands, pt3c, (IntPtr)0, (IntPtr)0);
                if (pt3c.Count > 0)
                {
                    return true;
                }
            }
            return false;
        }
    }
}
