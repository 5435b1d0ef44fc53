/*
 * Extends Polyline with a vertex helper and a side-aware offset. Offset always computes both
 * offset sets, one at the positive distance and one at the negative distance, and sums the area of
 * each set. It uses those areas or the sign of the distance to pick the result, then disposes the
 * set it discards. In returns the set with the smaller total area, Out the larger, Left the
 * negative-distance set, Right the positive-distance set, and Both returns both sets.
 */
using System;
using System.Collections.Generic;
using System.Linq;

using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;

namespace Design_Assistant
{
    public static class PolylineExtension
    {
        /// <summary>Adds a straight vertex (no bulge, no width) at the index.</summary>
        public static void AddVertexAt(this Polyline polyline, int index, Point2d point) => polyline.AddVertexAt(index, point, 0, 0, 0);
        public static IEnumerable<Polyline> Offset(this Polyline source, double offsetDist, PolylineExtension.OffsetSide side)
        {
            // The sign is dropped so that only side chooses the direction; -5 and 5 give the same
            // result.
            offsetDist = Math.Abs(offsetDist);

            var offsetsIn = source.GetOffsetCurves(offsetDist).Cast<Polyline>();
            var areaIn = offsetsIn.Select(pline => pline.Area).Sum();

            var offsetsOut = source.GetOffsetCurves(-offsetDist).Cast<Polyline>();
            var areaOut = offsetsOut.Select(pline => pline.Area).Sum();

            switch (side)
            {
                case PolylineExtension.OffsetSide.In:
                    // Example: for a closed 10 by 10 square offset by 1, the two sets have areas
                    // 64 and 144, and In returns the 64 set. When the areas are equal, In returns
                    // the negative-distance set and Out returns the positive-distance set.
                    if (areaIn < areaOut)
                    {
                        offsetsOut.Dispose();
                        return offsetsIn;
                    }
                    offsetsIn.Dispose();
                    return offsetsOut;
                case PolylineExtension.OffsetSide.Out:
                    if (areaIn < areaOut)
                    {
                        offsetsIn.Dispose();
                        return offsetsOut;
                    }
                    offsetsOut.Dispose();
                    return offsetsIn;
                case PolylineExtension.OffsetSide.Left:
                    offsetsIn.Dispose();
                    return offsetsOut;
                case PolylineExtension.OffsetSide.Right:
                    offsetsOut.Dispose();
                    return offsetsIn;
                case PolylineExtension.OffsetSide.Both:
                    // The positive-distance curves come first, and nothing is disposed.
                    return offsetsIn.Concat(offsetsOut);
                default:
                    // An undefined enum value returns null and disposes neither set.
                    return null; 
            }

        }

        /// <summary>
        /// Disposes every polyline in the set; the offsets use this to release the curves they do
        /// not return.
        /// </summary>
        private static void Dispose(this IEnumerable<Polyline> plines)
        {
            foreach (var pline in plines)
            {
                pline.Dispose();
            }
        }

        public enum OffsetSide
        {
            In,
            Out,
            Left,
            Right,
            Both
        }
    }
}
