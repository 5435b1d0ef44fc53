using NSVLibUtils;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;
using System;
using System.Collections.Generic;

namespace Design_Assistant
{
    /// <summary>
    /// Picks the boundary line that a point inside a wall or soffit faces first along a given
    /// direction, ignoring the line being split.
    /// </summary>
    public static class FindTargetLine
    {
        public static Line Result(Point3d pointToShoot, List<Line> potentialBoundaries, Vector3d referenceDirection, Line lineToSplit)
        {
            Line targetLine = null;
            double minimumLength = double.MaxValue;
            double shootToleranceOffset = 0.01;

            // Nudges the shoot point 0.01 units toward the end of lineToSplit so it never lies
            // exactly on that line; if pointToShoot equals that end point the vector is zero and
            // no offset is added.
            Vector3d firstOffset = pointToShoot.GetVectorTo(lineToSplit.EndPoint).GetNormal() * shootToleranceOffset;

            foreach (var item in potentialBoundaries)
            {
                // If they are exactly the same object, skip
                if (item == lineToSplit)
                    continue;

                // Add offset to pointToShoot, which point is guaranteed to be within wall or soffit
                Point3d shootPoint = pointToShoot.Add(firstOffset);

                // shootPoint is in center of wall/soffit. And closestPoint can be in either wall/soffit
                Point3d closestPoint = item.GetClosestPointTo(shootPoint, true);

                // Only candidates whose perpendicular foot lies within the segment itself count,
                // since closest points were taken on the extended line.
                if (!Check.IsPointOnLine(closestPoint, item))
                    continue;

                // Measure direction
                if (shootPoint.GetVectorTo(closestPoint).GetNormal() != referenceDirection)
                    continue;

                // Use shoot ray instead of line. Because target will not be blocker in Layout_Functions.Shoot
                using (var ray = new Line(shootPoint, closestPoint))
                {
                    // A candidate is rejected if any third line crosses the ray from the shoot
                    // point to it, so only the first unobstructed line can win.
                    bool foundBlocker = false;
                    foreach (var object2 in potentialBoundaries)
                    {
                        if (object2 != lineToSplit && object2 != item)
                        {
                            Point3dCollection result = new Point3dCollection();
                            ray.IntersectWith(object2, Intersect.OnBothOperands, result, IntPtr.Zero, IntPtr.Zero);

                            if (result.Count > 0 && Check.IsPointOnLine(result[0], object2))
                            {
                                foundBlocker = true; // Blocked by another object
                                break; // Stop checking other objects once a blocker is found
                            }
                        }
                    }

                    // Shorter lines are blocking lines by theory, so we will find closer lines
                    if (foundBlocker)
                        continue;

                    // Instead, using distance
                    if (ray.Length < minimumLength)
                    {
                        targetLine = item;
                        minimumLength = ray.Length;
                    }
                }
            }

            // Every candidate was skipped, blocked or pointed the wrong way, so there is no usable
            // boundary; callers must handle this exception.
            if (targetLine == null)
                throw new NullReferenceException("Could not find target line");

            return targetLine;
        }
    }
}
