/*
 * Computes, as a Region, the shadow that an obstruction casts inside a PCA boundary polyline as
 * seen from a sprinkler or detector. The obstruction is broken into straight edges. For each edge,
 * GetPointsOnPCA classifies how it meets the boundary and yields two boundary points.
 * GetShadowRegion then splits the boundary at those points, picks the piece on the far side from
 * the sprinkler, and closes it with the edge into a region. Calculate unites these regions, and
 * ModifyColumn first cuts a column down to the part between its tangent points. A failing edge is
 * skipped, and a null result means there is no shadow area.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using NSVLibUtils;
using NSVLibUtils.Welmebex;
using Gile.AutoCAD.R20.Geometry;
using System;
using System.Collections.Generic;
using System.Linq;

namespace ShadowCalculator
{
    public class ShadowUtils
    {

        /// <summary>
        /// Explodes the region into its boundary curves and treats each Line as one edge; exploded
        /// pieces that are not a Line are passed over. An exception on one edge drops only that
        /// edge. The method returns null when the union has no area.
        /// </summary>
        public static Region Calculate(Region obstruction, Point3d sprinklerPosition, Polyline pcaPolyline, bool ObstructionIsColumn = false)
        {
            Region res = new();

            using (DBObjectCollection objects = new DBObjectCollection())
            {
                obstruction.Explode(objects);
                foreach (var item in objects)
                {
                    using Line? curve = item as Line;
                    try
                    {
                        if (curve == null)
                        {
                            continue;
                        }
                        ObstructionStatus status;
                        (Point3d, Point3d) PointsOnPCA = GetPointsOnPCA(curve, pcaPolyline, sprinklerPosition, out status);

                        //if obstruction does not intesect with PL continue
                        if (status == ObstructionStatus.notIntersected)
                        {
                            continue;
                        }
                        using Region? shadow = GetShadowRegion(PointsOnPCA.Item1, PointsOnPCA.Item2, status, curve, pcaPolyline, sprinklerPosition);
                        // A polygon that could not be turned into a region comes back as an empty
                        // Region, and this area check filters it out.
                        if (shadow.Area > 0)
                        {
                            res.BooleanOperation(BooleanOperationType.BoolUnite, shadow);
                        }
                    }
                    catch (Exception)
                    {
                        //try catch to improve success rate. if some of obstructions fails continue
                        continue;
                    }
                    finally
                    {
                    }
                }
            }
            // Callers must handle null: an empty union is disposed here and not returned.
            if (res.Area > 0)
            {
                return res;
            }
            else
            {
                res.Dispose();
                return null;
            }
        }

        /// <summary>
        /// With ObstructionIsColumn, the outline is first replaced by the single piece kept by
        /// ModifyColumn, so only that piece's edges cast shadows. Any exception on a segment,
        /// whether from here or from the helpers, moves the loop on to the next index.
        /// </summary>
        public static Region Calculate(Polyline obstruction, Point3d sprinklerPosition, Polyline pcaPolyline, bool ObstructionIsColumn = false)
        {
            Region res = new();
            if (ObstructionIsColumn)
                obstruction = ModifyColumn(obstruction, sprinklerPosition);
            // A closed polyline has as many segments as vertices because the last segment wraps
            // back to vertex 0; an open one has one fewer. For example, 4 vertices give 4 segments
            // when closed and 3 when open.
            int maxLsgmentIndex = obstruction.Closed ? obstruction.NumberOfVertices : obstruction.NumberOfVertices - 1;
            for (int i = 0; i < maxLsgmentIndex; i++)
            {
                try
                {
                    LineSegment3d? curve = obstruction.GetLineSegmentAt(i);
                    if (curve == null)
                    {
                        continue;
                    }
                    ObstructionStatus status;
                    (Point3d, Point3d) PointsOnPCA = GetPointsOnPCA(curve, pcaPolyline, sprinklerPosition, out status);

                    //if obstruction does not intesect with PL continue
                    if (status == ObstructionStatus.notIntersected)
                    {
                        continue;
                    }
                    // Only a region with positive area is united into res.
                    Region? shadow = GetShadowRegion(PointsOnPCA.Item1, PointsOnPCA.Item2, status, curve, pcaPolyline, sprinklerPosition);
                    if (shadow.Area > 0)
                    {
                        res.BooleanOperation(BooleanOperationType.BoolUnite, shadow);
                        shadow.Dispose();
                        curve.Dispose();
                    }
                }
                catch (Exception)
                {
                    //try catch to improve success rate. if some of obstructions fails continue
                    continue;
                }
                finally
                {
                }
            }
            if (res.Area > 0)
            {
                return res;
            }
            else
            {
                res.Dispose();
                return null;
            }
        }

        /// <summary>
        /// The shadow of the straight chord between two points, such as the tangent points of a
        /// round obstruction seen from the sprinkler; null when nothing is blocked.
        /// </summary>
        public static Region Calculate(Point3d chordStart, Point3d chordEnd, Point3d sprinklerPosition, Polyline pcaPolyline)
        {
            using Polyline chord = new();
            // Bulge 0 keeps the chord straight. The resulting open two-vertex polyline has one
            // segment, so the call below yields that segment's shadow alone.
            chord.AddVertexAt(0, chordStart.Convert2d(), 0, 0, 0);
            chord.AddVertexAt(1, chordEnd.Convert2d(), 0, 0, 0);
            return Calculate(chord, sprinklerPosition, pcaPolyline);
        }

        /// <summary>
        /// Records how one obstruction edge meets the PCA boundary. GetPointsOnPCA sets it, and
        /// GetShadowRegion uses it to choose how to close the shadow polygon.
        /// </summary>
        enum ObstructionStatus
        {
            /// <summary>
            /// Also the result when the edge lies fully outside, crosses the boundary more than
            /// twice, or has two boundary points that coincide.
            /// </summary>
            notIntersected,
            CompletelyInside,// both start and end point is inside
            StartPointInside,
            EndPointInside,
            BothEndsOutside,// intersects with column or wall
        }
        /// <summary>
        /// Returns the parameters sorted ascending in a DoubleCollection; this is the order in
        /// which GetSplitCurves is given them.
        /// </summary>
        private static DoubleCollection GetDoubleCollection(IEnumerable<double> paramPoints)
        {
            //OrderBy is internal implementation of sort it does create new IOrderedEnumerable
            paramPoints = paramPoints.OrderBy(item => item);
            DoubleCollection res = new DoubleCollection();
            foreach (var item in paramPoints)
            {
                res.Add(item);
            }
            return res;

        }

        /// <summary>
        /// Cuts a column outline at the tangent points seen from pcaPosition and keeps only the
        /// piece whose vertex at index 1 lies farthest from that position; the other pieces are
        /// disposed. More than two tangent points throw, and this method is called outside the
        /// per-segment try in Calculate.
        /// </summary>
        public static Polyline ModifyColumn(Polyline obstruction, Point3d pcaPosition)
        {
            TangentPointFinder tangentPointFinder = new(obstruction);
            List<Point3d>? tangentPoints = tangentPointFinder.FindTangents(pcaPosition);
            if (tangentPoints.Count > 2)
            {
                throw new Exception("Column shape too complicated");
            }
            // Each tangent point is turned into its curve parameter on the outline, and the sorted
            // parameters become the split points.
            var paramPoints = tangentPoints.Select(pt => obstruction.GetParameterAtPoint(pt));
            var doubleCollection = GetDoubleCollection(paramPoints);
            var plColumnSplits = obstruction.GetSplitCurves(doubleCollection);
            var plColumnSplitsResult = plColumnSplits.Cast<Polyline>().ToList();
            obstruction = ClosestPolylineFinder.FindfarthestPLOnColumn(plColumnSplitsResult, pcaPosition);
            foreach (var item in plColumnSplitsResult)
            {
                if (item != obstruction)
                {
                    item.Dispose();
                }
            }
            return obstruction;
        }

        /// <summary>
        /// Builds the shadow of one straight edge. The PCA boundary is split at the two points from
        /// GetPointsOnPCA, one piece is chosen, and that piece is joined with the edge's end points
        /// into a closed polygon that is turned into a Region. The temporary polygon and the chosen
        /// piece are disposed before returning, and an empty Region is returned when conversion
        /// fails.
        /// </summary>
        private static Region GetShadowRegion(Point3d startPointOnPCA, Point3d endPointOnPCA, ObstructionStatus status, LineSegment3d segment, Polyline pcaPolyline, Point3d sprinklerPosition)
        {
            double parStart = pcaPolyline.GetParameterAtPoint(startPointOnPCA);
            double parEnd = pcaPolyline.GetParameterAtPoint(endPointOnPCA);
            // Gives the split call the two parameters in ascending order; for example, 3.4 and 1.2
            // become [1.2, 3.4].
            DoubleCollection splitPoints = new(parStart > parEnd ? [parEnd, parStart] : [parStart, parEnd]);

            Polyline? shadowPolyLine = null;
            try
            {
                using (DBObjectCollection shadowObjects = pcaPolyline.GetSplitCurves(splitPoints))
                {
                    // More than two pieces throw here. Fewer than two also throw, when
                    // shadowObjects[1] is read. Calculate then skips the edge.
                    if (shadowObjects.Count > 2)
                    {
                        throw new Exception("More than two shadow curves exist!");
                    }
                    Polyline shadowCurve1 = (Polyline)shadowObjects[0];
                    Polyline shadowCurve2 = (Polyline)shadowObjects[1];

                    try
                    {
                        //just handling exception
                        if (shadowCurve1.NumberOfVertices == 2)
                        {
                            //we Know that smallest polyline with 2 vertices is temp polyline. so we need to check if we get wrong polyline as shadow
                            shadowPolyLine = shadowCurve1;
                        }
                        else if (shadowCurve2.NumberOfVertices == 2)
                        {
                            //we Know that smallest polyline with 2 vertices is temp polyline. so we need to check if we get wrong polyline as shadow
                            shadowPolyLine = shadowCurve2;
                        }
                        else
                        {
                            //we need to check what is the shadow polyline
                            shadowPolyLine = shadowCurve1;
                            // Closing piece 1 along its chord makes an inside test possible. If
                            // the sprinkler lies inside piece 1, that piece is the sprinkler side,
                            // so piece 2 becomes the shadow.
                            shadowPolyLine.Closed = true;
                            try
                            {
                                if (shadowPolyLine.IsPointInside(sprinklerPosition))
                                {
                                    shadowPolyLine = shadowCurve2;
                                }
                            }
                            catch (Exception)
                            {
                                //Known exception
                                shadowPolyLine = shadowCurve2;
                                // If the inside test on piece 1 throws, the same test is run on
                                // piece 2 with the choice reversed.
                                shadowPolyLine.Closed = true;
                                if (shadowCurve2.IsPointInside(sprinklerPosition))
                                {
                                    shadowPolyLine = shadowCurve1;
                                }
                            }
                            shadowPolyLine.Closed = false;
                        }
                    }
                    finally
                    {
                        // Disposes whichever piece was not chosen; the chosen one is disposed by
                        // the outer finally.
                        if (shadowPolyLine == shadowCurve1)
                        {
                            shadowCurve2.Dispose();
                        }
                        else
                        {
                            shadowCurve1.Dispose();
                        }
                    }
                }
                Polyline separatorPoly = new Polyline();
                // A temporary Line copy of the segment, so its end points can be swapped without
                // changing the obstruction.
                using (Line splitedLine = new Line(segment.StartPoint, segment.EndPoint))
                {
                    switch (status)
                    {
                        case ObstructionStatus.notIntersected:
                            break;
                        case ObstructionStatus.CompletelyInside:// both start and end point is inside
                            // For an edge fully inside the PCA, both boundary points come from
                            // rays through its ends. The polygon goes from the edge start to the
                            // piece's first vertex, so the edge start must lie on the line from
                            // the sprinkler to that vertex; otherwise the end points are swapped
                            // so that the polygon's sides follow the two rays instead of crossing.
                            using (Line lineBetweenStartEnd = new Line(sprinklerPosition, shadowPolyLine.StartPoint))
                            {
                                //reorganize start and end points of ray between sprinkler and column
                                if (!splitedLine.StartPoint.IsPointOnLine(lineBetweenStartEnd))
                                {
                                    Point3d startPoint = splitedLine.StartPoint;
                                    splitedLine.StartPoint = splitedLine.EndPoint;
                                    splitedLine.EndPoint = startPoint;
                                }
                            }

                            // Polygon order is edge start, every vertex of the boundary piece,
                            // then edge end; closing the polygon joins the edge end back to the
                            // edge start.
                            separatorPoly.AddVertexAt(0, splitedLine.StartPoint.Convert2d(), 0, 0, 0);
                            //wall merge
                            MergeAtEnd(separatorPoly, shadowPolyLine);

                            //final merge
                            separatorPoly.AddVertexAt(separatorPoly.NumberOfVertices, splitedLine.EndPoint.Convert2d(), 0, 0, 0);
                            break;
                        case ObstructionStatus.StartPointInside:// start point inside
                            // With one end inside, the polygon is that end followed by the
                            // boundary piece, whose ends are the crossing point and the ray hit.
                            // Closing the polygon returns from the piece's last vertex to the
                            // inside end.
                            separatorPoly.AddVertexAt(0, splitedLine.StartPoint.Convert2d(), 0, 0, 0);
                            //wall merge
                            MergeAtEnd(separatorPoly, shadowPolyLine);
                            break;
                        case ObstructionStatus.EndPointInside:
                            separatorPoly.AddVertexAt(0, splitedLine.EndPoint.Convert2d(), 0, 0, 0);
                            //wall merge
                            MergeAtEnd(separatorPoly, shadowPolyLine);
                            break;
                        case ObstructionStatus.BothEndsOutside:// intersects with column or wall
                            // Both crossings lie on the edge, so the boundary piece alone, closed
                            // by its chord, forms the shadow.
                            MergeAtEnd(separatorPoly, shadowPolyLine);
                            break;
                        default:
                            break;
                    }
                }


                // Closing adds the final edge back to vertex 0. If ToRegion fails, the empty
                // Region returned has zero area, so Calculate skips it.
                separatorPoly.Closed = true;
                try
                {
                    Region region = separatorPoly.ToRegion();
                    return region;
                }
                catch (System.Exception)
                {
                    return new Region();
                }
                finally
                {
                    separatorPoly.Dispose();
                }
            }
            finally
            {
                shadowPolyLine?.Dispose();
            }

        }
        /// <summary>
        /// Builds the shadow the same way as the LineSegment3d overload, for a Line taken from an
        /// exploded Region. The differences: the split parameters are deduplicated, pieces are
        /// disposed inside the selection branches, and a CompletelyInside swap changes the passed
        /// Line's own end points.
        /// </summary>
        private static Region GetShadowRegion(Point3d startPointOnPCA, Point3d endPointOnPCA, ObstructionStatus status, Line obstruction, Polyline pcaPolyline, Point3d sprinklerPosition)
        {
            double parStart = pcaPolyline.GetParameterAtPoint(startPointOnPCA);
            double parEnd = pcaPolyline.GetParameterAtPoint(endPointOnPCA);
            // Distinct drops a repeated parameter, so (2.0, 2.0) gives the single split point
            // [2.0]; the remaining values are sorted ascending.
            DoubleCollection splitPoints = new([.. new double[] { parStart, parEnd }.Distinct().OrderBy(x => x)]);

            Polyline? shadowPolyLine = null;
            using (DBObjectCollection shadowObjects = pcaPolyline.GetSplitCurves(splitPoints))
            {
                if (shadowObjects.Count > 2)
                {
                    throw new Exception("More than two shadow curves exist!");
                }
                if ((shadowObjects[0] as Polyline).NumberOfVertices == 2)
                {
                    //we Know that smallest polyline with 2 vertices is temp polyline. so we need to check if we get wrong polyline as shadow
                    shadowPolyLine = shadowObjects[0] as Polyline;
                    shadowObjects[1].Dispose();
                }
                else if ((shadowObjects[1] as Polyline).NumberOfVertices == 2)
                {
                    //we Know that smallest polyline with 2 vertices is temp polyline. so we need to check if we get wrong polyline as shadow
                    shadowPolyLine = shadowObjects[1] as Polyline;
                    shadowObjects[0].Dispose();
                }
                else
                {
                    //we need to check what is the shadow polyline
                    shadowPolyLine = shadowObjects[0] as Polyline;
                    shadowPolyLine.Closed = true;
                    try
                    {
                        // Same test as in the other overload: if the sprinkler is inside closed
                        // piece 0, piece 1 is taken as the shadow.
                        if (shadowPolyLine.IsPointInside(sprinklerPosition))
                        {
                            shadowPolyLine = shadowObjects[1] as Polyline;
                            shadowObjects[0].Dispose();
                        }
                    }
                    catch (Exception)
                    {
                        //Known exception
                        shadowPolyLine = shadowObjects[1] as Polyline;
                        shadowPolyLine.Closed = true;
                        if ((shadowObjects[1] as Polyline).IsPointInside(sprinklerPosition))
                        {
                            shadowPolyLine = shadowObjects[0] as Polyline;

                            shadowObjects[1].Dispose();
                        }
                    }
                    shadowPolyLine.Closed = false;
                }
            }

            Polyline separatorPoly = new Polyline();
            switch (status)
            {
                case ObstructionStatus.notIntersected:
                    break;
                case ObstructionStatus.CompletelyInside:// both start and end point is inside
                    using (Line lineBetweenStartEnd = new Line(sprinklerPosition, shadowPolyLine.StartPoint))
                    {
                        //reorganize start and end points of ray between sprinkler and column
                        if (!obstruction.StartPoint.IsPointOnLine(lineBetweenStartEnd))
                        {
                            // Swaps the end points on the obstruction Line passed in, which
                            // Calculate disposes at the end of its iteration.
                            Point3d startPoint = obstruction.StartPoint;
                            obstruction.StartPoint = obstruction.EndPoint;
                            obstruction.EndPoint = startPoint;
                        }
                    }

                    separatorPoly.AddVertexAt(0, obstruction.StartPoint.Convert2d(), 0, 0, 0);
                    //wall merge
                    separatorPoly = MergeAtEnd(separatorPoly, shadowPolyLine);

                    //final merge
                    separatorPoly.AddVertexAt(separatorPoly.NumberOfVertices, obstruction.EndPoint.Convert2d(), 0, 0, 0);
                    break;
                case ObstructionStatus.StartPointInside:// start point isinside
                    separatorPoly.AddVertexAt(0, obstruction.StartPoint.Convert2d(), 0, 0, 0);
                    //wall merge
                    separatorPoly = MergeAtEnd(separatorPoly, shadowPolyLine);
                    break;
                case ObstructionStatus.EndPointInside:// end point inside
                    separatorPoly.AddVertexAt(0, obstruction.EndPoint.Convert2d(), 0, 0, 0);
                    //wall merge
                    separatorPoly = MergeAtEnd(separatorPoly, shadowPolyLine);
                    break;
                case ObstructionStatus.BothEndsOutside:// intersects with column or wall
                    separatorPoly = MergeAtEnd(separatorPoly, shadowPolyLine);
                    break;
            }


            // The polygon and the chosen piece are both disposed in the finally, after the region
            // has been built or the empty one returned.
            separatorPoly.Closed = true;
            try
            {
                Region region = separatorPoly.ToRegion();
                return region;
            }
            catch (System.Exception)
            {
                return new Region();
            }
            finally
            {
                separatorPoly.Dispose();
                shadowPolyLine.Dispose();
            }

        }


        /// <summary>
        /// Returns the tangent points on the obstruction as seen from refPoint, each rebuilt as a
        /// new Point3d with the same coordinates.
        /// </summary>
        public static List<Point3d> FindTangentsOnPl(Polyline obstruction, Point3d refPoint)
        {
            TangentPointFinder tangentPointFinder = new(obstruction);
            return tangentPointFinder.FindTangents(refPoint).ConvertAll(pt => new Point3d(pt.X, pt.Y, pt.Z));
        }

        /// <summary>
        /// Appends every vertex of extensionPolyline to the end of mainPolyline, keeping each bulge
        /// so that arcs in the boundary piece stay arcs. The last copied vertex gets bulge 0,
        /// because its bulge would shape the segment to whatever follows, such as the edge end
        /// point or the closing segment, which must stay straight. mainPolyline is changed in place
        /// and also returned.
        /// </summary>
        private static Polyline MergeAtEnd(Polyline mainPolyline, Polyline extensionPolyline)
        {

            for (int i = 0; i < extensionPolyline.NumberOfVertices; i++)
            {
                double bulge = extensionPolyline.GetBulgeAt(i);
                if (i == extensionPolyline.NumberOfVertices - 1)
                {
                    bulge = 0;
                }
                mainPolyline.AddVertexAt(mainPolyline.NumberOfVertices, extensionPolyline.GetPoint2dAt(i), bulge, 0, 0);
            }
            return mainPolyline;
        }

        /// <summary>
        /// Finds the two boundary points that bound one edge's shadow and sets status from the
        /// edge's crossings with the PCA boundary. Zero crossings with the start inside means the
        /// edge is fully inside, and both points come from rays through its ends. One crossing is
        /// paired with the ray hit through whichever end is inside. Two crossings are used
        /// directly. Every other case leaves status notIntersected and both points at the origin.
        /// </summary>
        private static (Point3d, Point3d) GetPointsOnPCA(LineSegment3d obstructionSegment, Polyline pcaPolyline, Point3d sprinklerPosition, out ObstructionStatus status)
        {//Sprinkler/detector to obstruction total polyline = total shadow polyline, also column converted to polyline!
            //variable set for return
            (Point3d, Point3d) pointsOnPCA = (Point3d.Origin, Point3d.Origin);
            status = ObstructionStatus.notIntersected;
            using Line obstructionLine = new Line(obstructionSegment.StartPoint, obstructionSegment.EndPoint);
            Point3dCollection pointsOfIntersection = [];
            // OnBothOperands counts only points lying on both the finite edge and the boundary, so
            // an edge that stops short of the boundary has no crossing.
            pcaPolyline.IntersectWith(obstructionLine, Intersect.OnBothOperands, pointsOfIntersection, IntPtr.Zero, IntPtr.Zero);
            switch (pointsOfIntersection.Count)
            {
                case 0:
                    //completly inside of PCA
                    if (pcaPolyline.IsPointInside(obstructionLine.StartPoint))
                    {
                        status = ObstructionStatus.CompletelyInside;
                        pointsOnPCA = PointShooter.ExtendToPCA(pcaPolyline, sprinklerPosition, obstructionLine);
                    }
                    break;
                case 1:
                    //start or end point of obstruction is inside of PCA
                    if (pcaPolyline.IsPointInside(obstructionLine.StartPoint))
                    {
                        status = ObstructionStatus.StartPointInside;
                        // Example: an edge from (2,0), inside, to (20,0), outside, crosses the
                        // boundary at (10,0). The result is (10,0) together with the point where
                        // the ray from the sprinkler through (2,0) meets the boundary.
                        Point3d extendAtStartPoint = PointShooter.ExtendToPCA(pcaPolyline, sprinklerPosition, obstructionLine.StartPoint);
                        pointsOnPCA = (pointsOfIntersection[0], extendAtStartPoint);
                    }
                    else
                    {
                        status = ObstructionStatus.EndPointInside;
                        Point3d extendAtEndPoint = PointShooter.ExtendToPCA(pcaPolyline, sprinklerPosition, obstructionLine.EndPoint);
                        pointsOnPCA = (pointsOfIntersection[0], extendAtEndPoint);
                    }
                    break;
                case 2:
                    status = ObstructionStatus.BothEndsOutside;
                    pointsOnPCA = (pointsOfIntersection[0], pointsOfIntersection[1]);
                    break;
                default:
                    break;
            }
            //if intersected sprinkler and obstruction at the same point
            if (pointsOnPCA.Item1 == pointsOnPCA.Item2)
            {
                // Equal points would give a zero-width shadow; this check is also how the fully
                // outside case, still at (origin, origin), ends up as notIntersected.
                status = ObstructionStatus.notIntersected;
            }
            return pointsOnPCA;
        }
        /// <summary>
        /// Same classification as the LineSegment3d overload, but it intersects the given Line
        /// directly instead of building a temporary copy.
        /// </summary>
        private static (Point3d, Point3d) GetPointsOnPCA(Line obstruction, Polyline pcaPolyline, Point3d sprinklerPosition, out ObstructionStatus status)
        {//Sprinkler/detector to obstruction total polyline = total shadow polyline, also column converted to polyline!

            //variable set for return
            (Point3d, Point3d) pointsOnPCA = (Point3d.Origin, Point3d.Origin);
            status = ObstructionStatus.notIntersected;
            Point3dCollection pointsOfIntersection = new Point3dCollection();
            pcaPolyline.IntersectWith(obstruction, Intersect.OnBothOperands, pointsOfIntersection, IntPtr.Zero, IntPtr.Zero);
            switch (pointsOfIntersection.Count)
            {
                case 0:
                    //completly inside of PCA
                    if (pcaPolyline.IsPointInside(obstruction.StartPoint))
                    {
                        status = ObstructionStatus.CompletelyInside;
                        pointsOnPCA = PointShooter.ExtendToPCA(pcaPolyline, sprinklerPosition, obstruction);
                    }
                    break;
                case 1:
                    //start or end point of obstruction is inside of PCA
                    if (pcaPolyline.IsPointInside(obstruction.StartPoint))
                    {
                        status = ObstructionStatus.StartPointInside;
                        Point3d extendAtStartPoint = PointShooter.ExtendToPCA(pcaPolyline, sprinklerPosition, obstruction.StartPoint);
                        pointsOnPCA = (pointsOfIntersection[0], extendAtStartPoint);
                    }
                    else
                    {
                        status = ObstructionStatus.EndPointInside;
                        Point3d extendAtEndPoint = PointShooter.ExtendToPCA(pcaPolyline, sprinklerPosition, obstruction.EndPoint);
                        pointsOnPCA = (pointsOfIntersection[0], extendAtEndPoint);
                    }
                    break;
                case 2:
                    status = ObstructionStatus.BothEndsOutside;
                    pointsOnPCA = (pointsOfIntersection[0], pointsOfIntersection[1]);
                    break;
                default:
                    break;
            }
            //if intersected sprinkler and obstruction at the same point
            if (pointsOnPCA.Item1 == pointsOnPCA.Item2)
            {
                status = ObstructionStatus.notIntersected;
            }
            return pointsOnPCA;
        }

    }

}
