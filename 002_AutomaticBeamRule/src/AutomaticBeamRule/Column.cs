/*
 * Models a rectangular column and the clearance ring around it. The constructor derives an offset
 * distance from the outline's short and long sides and from the configured standard edition,
 * sprinkler type and units. It then rounds that distance to two decimals and grows the outline by
 * it into a region with rounded corners. ColumnFactory either adds new outline polylines to the
 * current space with column styling or reuses ones already in the drawing. In both cases it tags
 * each polyline with its type and offset in BeamRuleApp XData.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using NSVLibUtils;
using NSVLibUtils.Welmebex;
using System;
using System.Collections.Generic;
using PelnoFen;
using PelnoFen.Enums;
using Autodesk.AutoCAD.ApplicationServices;

namespace AutomaticBeamRule
{
    public class Column: IPhysicalBarrier
    {
        /// <summary>
        /// Rebuilt from the outline on every access, so each read returns a new region.
        /// </summary>
        public Region SectionRegion => NSVLibUtils.RegionUtils.CreateRegionFromCurve(CenterPolyline);

        public Polyline CenterPolyline { get; set; }
        public double OffsetValue { get; set; }
        public Region ShadowZone { get; set; }
        public Column(Polyline polyline)
        {
            this.CenterPolyline = polyline;
            this.OffsetValue = FindShadowZone(polyline);
            // The value is rounded before the zone is built, so the region and the offset written
            // to XData use the same number.
            this.OffsetValue = Math.Round(OffsetValue, 2);
            this.ShadowZone = GetShadowZone(polyline, OffsetValue);
        }

        /// <summary>
        /// Expects an axis-aligned four-vertex outline ordered bottom-left, bottom-right,
        /// top-right, top-left. Edge 0-1 is pushed down, 1-2 right, 2-3 up and 3-0 left by the
        /// offset, which gives eight vertices.
        /// </summary>
        static Region GetShadowZone(Polyline columnPolyline, double offset)
        {
            var p1 = columnPolyline.GetPoint2dAt(1);
            p1 = p1.Add(-Vector2d.YAxis * offset);
            // The chord between the two pushed-out points at a corner is the offset times the
            // square root of two, for example about 50.91 for an offset of 36. The bulge is
            // computed from that chord and the offset, and the same bulge is reused at all four
            // corners.
            var distanceBetweenRightPoints = p1.GetDistanceTo(columnPolyline.GetPoint2dAt(1).Add(Vector2d.XAxis * offset));
            double bulge = BuldgeUtils.GetBuldge(offset, distanceBetweenRightPoints);
            Polyline updatedPolyline = new Polyline();
            updatedPolyline.SetDatabaseDefaults();
            updatedPolyline.ColorIndex = 1;
            updatedPolyline.AddVertexAt(0, columnPolyline.GetPoint2dAt(0).Add(-Vector2d.YAxis * offset), 0, 0, 0);
            // A bulge on a vertex shapes the segment to the next vertex, so the bulges on vertices
            // 1, 3, 5 and 7 round the corners at original vertices 1, 2, 3 and 0.
            updatedPolyline.AddVertexAt(1, columnPolyline.GetPoint2dAt(1).Add(-Vector2d.YAxis * offset), bulge, 0, 0);

            updatedPolyline.AddVertexAt(2, columnPolyline.GetPoint2dAt(1).Add(Vector2d.XAxis * offset), 0, 0, 0);
            updatedPolyline.AddVertexAt(3, columnPolyline.GetPoint2dAt(2).Add(Vector2d.XAxis * offset), bulge, 0, 0);

            updatedPolyline.AddVertexAt(4, columnPolyline.GetPoint2dAt(2).Add(Vector2d.YAxis * offset), 0, 0, 0);
            updatedPolyline.AddVertexAt(5, columnPolyline.GetPoint2dAt(3).Add(Vector2d.YAxis * offset), bulge, 0, 0);

            updatedPolyline.AddVertexAt(6, columnPolyline.GetPoint2dAt(3).Add(-Vector2d.XAxis * offset), 0, 0, 0);
            updatedPolyline.AddVertexAt(7, columnPolyline.GetPoint2dAt(0).Add(-Vector2d.XAxis * offset), bulge, 0, 0);
            updatedPolyline.Closed = true;

            return updatedPolyline.ToRegion();
        }

        static double FindShadowZone(Polyline polyline)
        {

            // Side lengths come only from the first two segments, which for a rectangle are two
            // adjacent sides.
            double shortLength = polyline.GetLineSegmentAt(0).Length > polyline.GetLineSegmentAt(1).Length ? polyline.GetLineSegmentAt(1).Length : polyline.GetLineSegmentAt(0).Length;
            double longLength = polyline.GetLineSegmentAt(0).Length > polyline.GetLineSegmentAt(1).Length ? polyline.GetLineSegmentAt(0).Length : polyline.GetLineSegmentAt(1).Length;
            double shadowOffset;
            switch (InputData.StandardEdition)
            {
                case StandardEdition.NFPA_20_23:
                    switch (InputData.SprinklerType)
                    {
                        // w or q
                        case SprinklerType.Horizontal:
                        case SprinklerType.Upright:
                            int distanceThreshold = InputData.Unit == Unit.SI ? 225 : 9;
                            // SI example: a long side of 200 is within 225 and gives 800, while a
                            // long side of 300 gives the fixed 900. In the other units the limit
                            // is 9 and the cap is 36.
                            if (longLength <= distanceThreshold) shadowOffset = 4 * longLength; else shadowOffset = InputData.Unit == Unit.SI ? 900 : 36;
                            break;
                        case SprinklerType.Pendent:
                            // Pendent gets 10000 regardless of column size, in every edition.
                            shadowOffset = 10000;
                            break;
                        case SprinklerType.Chandelier:
                            int distanceThresholdC = InputData.Unit == Unit.SI ? 200 : 8;
                            // SI example: a short side of 150 gives 450, while 250 exceeds 200 and
                            // gives 10000.
                            if (shortLength <= distanceThresholdC) shadowOffset = 3 * shortLength; else shadowOffset = 10000;
                            break;
                        case SprinklerType.Sidewall:
                            int distanceThresholdS = InputData.Unit == Unit.SI ? 200 : 8;
                            // Sidewall works from the long side: 150 in SI gives 450, and anything
                            // over 200 is capped at 600, or 24 in the other units.
                            if (longLength <= distanceThresholdS) shadowOffset = 3 * longLength; else shadowOffset = InputData.Unit == Unit.SI ? 600 : 24;
                            break;
                        default:
                            throw new NotImplementedException("spirnkler type not supported");
                    }
                    break;
                // UL applies the multipliers to horizontal, upright and sidewall with no size
                // threshold, so a long side of 300 gives 1200 for upright.
                case StandardEdition.UL:
                    switch (InputData.SprinklerType)
                    {
                        case SprinklerType.Horizontal:
                        case SprinklerType.Upright:
                            shadowOffset = longLength * 4;
                            break;
                        case SprinklerType.Pendent:
                            shadowOffset = 10000;
                            break;
                        case SprinklerType.Chandelier:
                            int distanceThresholdC = InputData.Unit == Unit.SI ? 200 : 8;
                            if (shortLength <= distanceThresholdC) shadowOffset = shortLength * 3; else shadowOffset = 10000;
                            break;
                        case SprinklerType.Sidewall:
                            shadowOffset = 3 * longLength;
                            break;
                        default:
                            throw new NotImplementedException("spirnkler type not supported");
                    }
                    break;
                // Any other edition repeats the UL rules exactly.
                default:
                    switch (InputData.SprinklerType)
                    {
                        case SprinklerType.Horizontal:
                        case SprinklerType.Upright:
                            shadowOffset = longLength * 4;
                            break;
                        case SprinklerType.Pendent:
                            shadowOffset = 10000;
                            break;
                        case SprinklerType.Chandelier:
                            int distanceThresholdC = InputData.Unit == Unit.SI ? 200 : 8;
                            if (shortLength <= distanceThresholdC) shadowOffset = shortLength * 3; else shadowOffset = 10000;
                            break;
                        case SprinklerType.Sidewall:
                            shadowOffset = 3 * longLength;
                            break;
                        default:
                            throw new NotImplementedException("spirnkler type not supported");
                    }
                    break;
            }
            return shadowOffset;
        }
    }

    public static class ColumnFactory
    {
        public static List<Column> CreateColumns(params Polyline[] columnPolylines)
        {
            Autodesk.AutoCAD.DatabaseServices.Database workingDatabase = Application.DocumentManager.MdiActiveDocument.Database;
            List<Column> columns = new List<Column>();
            // Only the first polyline decides the path: if it is already in the database, every
            // polyline is treated as existing. An empty array throws here.
            if (columnPolylines[0].ObjectId != ObjectId.Null)
            {
                return SelectPreviousColuns(columnPolylines);
            }
            else
            {
                using (Transaction transaction = workingDatabase.TransactionManager.StartTransaction())
                {
                    var blockTableRecord = transaction.GetObject(workingDatabase.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;
                    foreach (Polyline columnPolyline in columnPolylines)
                    {
                        // styling
                        columnPolyline.Layer = PelnoFen.Enums.NSVLayers.Column.ToString();
                        columnPolyline.Transparency = new Autodesk.AutoCAD.Colors.Transparency(70);
                        // 256 is ByLayer, so the colour comes from the column layer.
                        columnPolyline.ColorIndex = 256;
                        var column = new Column(columnPolyline);
                        columnPolyline.ConstantWidth = InputData.Unit == Unit.SI ? 13 : 6;

                        var properties = new System.Collections.Generic.Dictionary<string, string>
                            {
                              { "type", ObstructionType.COLUMN.ToString() },
                              { "shadowoffset", column.OffsetValue.ToString() },
                            };
                        // The entity is appended and registered with the transaction before its
                        // XData is written. Nothing is kept unless Commit runs.
                        blockTableRecord.AppendEntity(columnPolyline);
                        transaction.AddNewlyCreatedDBObject(columnPolyline, true);

                        XDataUtil.SetXdata(transaction, columnPolyline, "BeamRuleApp", properties);
                        columns.Add(column);
                    }
                    transaction.Commit();
                }
                return columns;
            }
        }

        /// <summary>
        /// Handles polylines already in the drawing: it recomputes each offset and rewrites the
        /// XData, leaving layer and style unchanged.
        /// </summary>
        private static List<Column> SelectPreviousColuns(params Polyline[] columnPolylines)
        {

            Autodesk.AutoCAD.DatabaseServices.Database workingDatabase = Application.DocumentManager.MdiActiveDocument.Database;
            List<Column> columns = new List<Column>();
            using (Transaction transaction = workingDatabase.TransactionManager.StartTransaction())
            {
                foreach (Polyline columnPolyline in columnPolylines)
                {
                    try
                    {
                        var column = new Column(columnPolyline);
                        // Opens the existing entity for write in this transaction before its XData
                        // is changed.
                        transaction.GetObject(columnPolyline.ObjectId, OpenMode.ForWrite);
                        var properties = new System.Collections.Generic.Dictionary<string, string>
                            {
                              { "type", ObstructionType.COLUMN.ToString() },
                              { "shadowoffset", column.OffsetValue.ToString() },
                            };
                        XDataUtil.SetXdata(transaction, columnPolyline, "BeamRuleApp", properties);
                        columns.Add(column);
                    }
                    catch (Exception)
                    {
                        // Any failure, such as an outline with fewer than four vertices or an
                        // unsupported sprinkler type, prints this message, highlights the polyline
                        // and leaves that column out of the result.
                        Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("Highlighted object is not a valid beam");
                        columnPolyline.Highlight();
                    }

                }
                transaction.Commit();
            }
            return columns;
        }
    }
}
