/*
 * Computes the area that a straight-edged obstruction hides from a sprinkler position within a PCA
 * boundary polyline, working one straight edge at a time. For each edge, GetPointsOnPCA counts the
 * edge's crossings with the boundary, classifies the edge and yields two points on the boundary.
 * GetShadowRegion then splits the boundary at those points, keeps one piece, joins it with the
 * edge's inside end points into a closed polyline and converts that to a Region. The per-edge
 * regions are united with BoolUnite, either into the instance fields by the constructor or into
 * the Region returned by a static Calculate overload. Edges whose processing throws are skipped,
 * so a result can cover only part of the obstruction.
 */
using NSVLibUtils;
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Gile.AutoCAD.R20.Geometry;

namespace Design_Assistant
{
    /// <summary>
    /// Contains the code for finding shadow region for any polyline except pacakging column
    /// </summary>
    public class ShadowUtils
    {
        /// <summary>
        /// Classifies how one obstruction edge meets the PCA boundary; the value decides which edge
        /// end points are placed before the boundary piece in the shadow polygon.
        /// </summary>
        private enum ObstructionStatus
        {
            /// <summary>
            /// Set when the edge has no crossing and its start point is not inside, when it has
            /// more than two crossings, or when both boundary points come out equal; such edges are
            /// skipped.
            /// </summary>
            notIntersected,
            /// <summary>
            /// No crossing and the start point inside, so both edge ends are projected to the
            /// boundary.
            /// </summary>
            CompletelyInside,
            /// <summary>
            /// One crossing with the start point inside; the other boundary point is the start
            /// point's projection.
            /// </summary>
            StartPointInside,
            /// <summary>
            /// One crossing with the start point not inside, so the end point is the one projected.
            /// </summary>
            EndPointInside,
            /// <summary>
            /// Two crossings; the polygon is the boundary piece between them, and its closing edge
            /// runs back along the obstruction.
            /// </summary>
            BothEndsOutside

        }
        /// <summary>
        /// Filled only by the instance GetShadowRegion, one closed polyline per edge that reaches
        /// its final step; these polylines are never disposed here, so the holder of this object
        /// owns them.
        /// </summary>
        public List<Polyline> ShadowPolylines = new List<Polyline>();
        /// <summary>
        /// Union of all edge shadows built by the constructor; stays empty when no edge produces a
        /// region with area.
        /// </summary>
        public Region Region = new Region();

        /// <summary>
        /// Builds the shadow region of a polyline obstruction and collects the shadow polylines.
        /// </summary>
        /// <param name="obstruction">Polyline representing the obstruction.</param>
        /// <param name="sprinklerPosition">The position of the sprinkler</param>
        /// <param name="pcaPolyline">Polyline representing the perimeter of PCA</param>
        /// <param name="duplicates">Repeated vertices found in the shadow polyline</param>
        public ShadowUtils(Polyline obstruction, Point3d sprinklerPosition, Polyline pcaPolyline, out List<Point3d> duplicates)
        {
            ShadowPolylines = new List<Polyline>();
            // Each GetShadowRegion call replaces this list, so the caller receives the duplicates
            // of the last edge that reached that call.
            duplicates = new List<Point3d>();
            Region = new Region();
            using (var collection = new DBObjectCollection())
            {
                // Explode fills the collection with new entities for the polyline's pieces; only
                // Line pieces are processed below and every other piece is skipped.
                obstruction.Explode(collection);
                foreach (var obj in collection)
                {
                    var segment = obj as Line;
                    try
                    {
                        if (segment == null)
                            continue;
                        // Uses the Line overload of GetPointsOnPCA, which reads the exploded Line
                        // directly and does not dispose it.
                        var (startPointOnPCA, endPointOnPCA, status) = GetPointsOnPCA(segment, pcaPolyline, sprinklerPosition);
                        if (status == ObstructionStatus.notIntersected)
                            continue;
                        try
                        {
                            // The instance overload also records the closed polyline in
                            // ShadowPolylines and reports its repeated vertices.
                            using (var shadowRegion = GetShadowRegion(startPointOnPCA, endPointOnPCA, status, segment,
                                       pcaPolyline,
                                       sprinklerPosition, out duplicates))
                            {
                                // Zero-area regions, including the empty Region returned when
                                // conversion fails, are left out of the union.
                                if (shadowRegion.Area > 0)
                                {
                                    // BoolUnite merges shadowRegion into Region, so the union
                                    // grows one edge at a time.
                                    Region.BooleanOperation(BooleanOperationType.BoolUnite, shadowRegion);
                                }
                            }
                        }
                        catch (System.Exception)
                        {
                            continue;
                        }

                        continue;
                    }
                    catch (Autodesk.AutoCAD.Runtime.Exception ex)
                    {
                        // This needs an open active document; without one, this reporting line
                        // would itself fail.
                        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("\nShadowUitls RunTime Exception: " + ex.Message);
                        continue;
                    }
                    catch (System.Exception ex)
                    {
                        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("\nShadowUtils system Exception: " + ex.Message);
                        continue;
                    }
                    finally
                    {
                        segment?.Dispose();
                    }
                }
            }
        }

        /// <summary>
        /// Creates shadow Region for a 2D block in entity/layout view.
        /// </summary>
        /// <param name="obstruction">2-D block representing the obstruction. 
        /// Since this block will be exploded in this method, pass the copied 2D block.</param>
        /// <param name="sprinklerPosition">The position of the sprinkler</param>
        /// <param name="pcaPolyline">Polyline representing the perimeter of PCA</param>
        /// <returns>If an error occurs then empty Region. Else the shadow region</returns>
        public static Region Calculate(Region obstruction, Point3d sprinklerPosition, Polyline pcaPolyline, bool ObstructionIsColumn = false)
        {
            // Accumulates the union of every edge shadow; it starts empty so the first BoolUnite
            // simply takes the first edge's region.
            Region shadow = new Region();
            using (var collection = new DBObjectCollection())
            {
                // Only the Line pieces among the exploded parts contribute; arcs or other parts
                // are skipped by the null check.
                obstruction.Explode(collection);
                foreach (var obj in collection)
                {
                    var segment = obj as Line;
                    try
                    {
                        if (segment == null)
                            continue;
                        // Same classification as in the constructor; notIntersected edges cast no
                        // shadow and are skipped.
                        var (startPointOnPCA, endPointOnPCA, status) = GetPointsOnPCA(segment, pcaPolyline, sprinklerPosition);
                        if (status == ObstructionStatus.notIntersected)
                            continue;
                        try
                        {
                            // Static Line overload: it wraps any failure in a new
                            // System.Exception, which the catch below discards.
                            using (var shadowRegion = GetShadowRegion(startPointOnPCA, endPointOnPCA, status, segment,
                                       pcaPolyline,
                                       sprinklerPosition))
                            {
                                if (shadowRegion.Area > 0)
                                {
                                    shadow.BooleanOperation(BooleanOperationType.BoolUnite, shadowRegion);
                                }
                            }
                        }
                        catch (System.Exception)
                        {
                            continue;
                        }

                        continue;
                    }
                    catch (Autodesk.AutoCAD.Runtime.Exception ex)
                    {
                        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("\nShadowUitls RunTime Exception: " + ex.Message);
                        continue;
                    }
                    catch (System.Exception ex)
                    {
                        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.WriteMessage("\nShadowUtils system Exception: " + ex.Message);
                        continue;
                    }
                    finally
                    {
                        segment?.Dispose();
                    }

                }
            }

            // A union without area is replaced by a fresh empty Region, so callers can test Area
            // or simply unite the result either way.
            if (shadow.Area > 0)
            {
                return shadow;
            }
            else
            {
                shadow.Dispose();
                return new Region();
            }
        }

        /// <summary>
        /// Creates shadow Region for a polyline in entity/layout view.
        /// </summary>
        /// <param name="obstruction">Polyline representing the obstruction.</param>
        /// <param name="sprinklerPosition">The position of the sprinkler</param>
        /// <param name="pcaPolyline">Polyline representing the perimeter of PCA</param>
        /// <returns>If an error occurs then empty Region. Else the shadow region</returns>
        public static Region Calculate(Polyline obstruction, Point3d sprinklerPosition, Polyline pcaPolyline, bool ObstructionIsColumn = false)
        {
            Region shadow = new Region();
            // ModifyColumn runs outside the per-edge try, so its "too complicated" exception
            // reaches the caller of Calculate.
            if (ObstructionIsColumn)
                obstruction = ModifyColumn(obstruction, sprinklerPosition);


            // A closed polyline with n vertices has n segments, the last joining the final vertex
            // to the first; an open one has n - 1. A closed rectangle gives 4 edges, an open
            // 4-vertex chain gives 3.
            int loopcount = obstruction.Closed == true ? obstruction.NumberOfVertices : obstruction.NumberOfVertices - 1;
            for (var i = 0; i < loopcount; i++)
            {
                try
                {
                    // GetLineSegmentAt returns a geometric segment rather than a database entity;
                    // any exception it raises is caught below and skips the edge.
                    var segment = obstruction.GetLineSegmentAt(i);
                    if (segment == null)
                        continue;
                    // Uses the LineSegment3d overload, which builds and disposes its own temporary
                    // Line for the intersection test.
                    var (startPointOnPCA, endPointOnPCA, status) = GetPointsOnPCA(segment, pcaPolyline, sprinklerPosition);
                    if (status == ObstructionStatus.notIntersected)
                        continue;
                    // Static LineSegment3d overload: it returns an empty Region when the polygon
                    // cannot be converted, and the Area check below drops it.
                    using (var shadowRegion = GetShadowRegion(startPointOnPCA, endPointOnPCA, status, segment, pcaPolyline,
                               sprinklerPosition))
                    {
                        if (shadowRegion.Area > 0)
                        {
                            shadow.BooleanOperation(BooleanOperationType.BoolUnite, shadowRegion);
                        }
                    }
                    segment.Dispose();
                }
                catch (System.Exception)
                {
                    continue;
                }


            }
            if (shadow.Area > 0)
            {
                return shadow;
            }
            else
            {
                shadow.Dispose();
                return new Region();
            }
        }

        /// <summary>
        /// Sorts the values ascending so the split parameters increase along the curve; for example
        /// {2.7, 0.4} becomes the collection 0.4, 2.7.
        /// </summary>
        static DoubleCollection GetDoubleCollection(IEnumerable<double> paramPoints)
        {
            paramPoints = paramPoints.OrderBy(item => item);
            var result = new DoubleCollection();
            foreach (var item in paramPoints)
            {
                result.Add(item);
            }

            return result;
        }

        /// <summary>
        /// Converts packing column to normal shape polyline
        /// </summary>
        public static Polyline ModifyColumn(Polyline obstruction, Point3d pcaPosition)
        {

            // Tangent points are taken as seen from the position passed in; Calculate passes the
            // sprinkler position here.
            var tempfinder = new ShadowCalculator.TangentPointFinder(obstruction);
            var points = tempfinder.FindTangents(pcaPosition);
            // At most two tangent points are accepted, because the column must be cut into a
            // single visible piece and the rest.
            if (points.Count > 2)
            {
                throw new System.Exception("Column shape too complicated");
            }
            // Each tangent point is turned into its parameter on the column polyline, and the
            // parameters are sorted for GetSplitCurves.
            var splitParams = GetDoubleCollection(points.Select(pt => obstruction.GetParameterAtPoint(pt)));
            // The pieces of a split Polyline are cast to Polyline, so any other curve type would
            // make this cast throw.
            var splitcrves = ((Curve)obstruction).GetSplitCurves(splitParams).Cast<Polyline>().ToList();
            // The piece FindfarthestPLOnColumn selects replaces the column for the rest of the
            // shadow calculation.
            obstruction = ShadowCalculator.ClosestPolylineFinder.FindfarthestPLOnColumn(splitcrves, pcaPosition);


            // Every piece except the one that is kept is disposed here; the caller owns the
            // returned polyline.
            foreach (var item in splitcrves)
            {
                if (item != obstruction)
                {
                    item.Dispose();
                }
            }

            return obstruction;
        }

        /// <summary>
        /// Builds one edge's shadow polygon: the boundary piece between the two PCA points,
        /// preceded by the edge's inside end points, closed and converted to a Region.
        /// </summary>
        static Region GetShadowRegion(Point3d startPointOnPCA, Point3d endPointOnPCA,
            ObstructionStatus status,
            LineSegment3d segment, Polyline pcaPolyline, Point3d sprinklerPosition)
        {
            // Parameters of the two boundary points on the PCA; GetPointsOnPCA already skipped
            // edges whose two points are equal.
            var param1 = pcaPolyline.GetParameterAtPoint(startPointOnPCA);
            var param2 = pcaPolyline.GetParameterAtPoint(endPointOnPCA);
            // The parameters are passed in increasing order, as GetSplitCurves needs.
            var paramCol = new DoubleCollection(param1 < param2
                ? new double[] { param1, param2 }
                : new double[] { param2, param1 });
            Polyline shadowPolyline = null;
            // Splitting the boundary at the two parameters is expected to give exactly two pieces,
            // one on each side of the cut; more than two raises an exception.
            using (var tempCollection = pcaPolyline.GetSplitCurves(paramCol))
            {
                if (tempCollection.Count > 2)
                    throw new System.Exception("More than two shadow curves exist!");
                var locpl1 = tempCollection[0] as Polyline;
                var locpl2 = tempCollection[1] as Polyline;
                try
                {
                    // A piece with exactly two vertices is a single straight run of the boundary
                    // and is taken without an inside test.
                    if (locpl1.NumberOfVertices == 2)
                    {
                        shadowPolyline = locpl1;
                    }

                    else if (locpl2.NumberOfVertices == 2)
                    {
                        shadowPolyline = locpl2;
                    }
                    else
                    {
                        // Otherwise locpl1 is closed temporarily and tested: if the sprinkler lies
                        // inside it, the shadow is on the other piece.
                        shadowPolyline = locpl1;
                        shadowPolyline.Closed = true;
                        try
                        {
                            if (Check.IsPointInside(shadowPolyline, sprinklerPosition))
                            {
                                shadowPolyline = locpl2;
                            }
                        }
                        catch (System.Exception)
                        {
                            shadowPolyline = locpl2;
                            shadowPolyline.Closed = true;
                            if (Check.IsPointInside(locpl2, sprinklerPosition))
                            {
                                shadowPolyline = locpl1;
                            }
                        }

                        // Reopened so that MergeAtEnd appends it as a chain, without a closing
                        // segment of its own.
                        shadowPolyline.Closed = false;
                    }

                }
                finally
                {
                    // Disposes whichever piece was not chosen; the chosen piece is disposed once
                    // the polygon is built.
                    if (shadowPolyline == locpl1)
                    {
                        locpl2.Dispose();
                    }
                    else
                    {
                        locpl1.Dispose();
                    }
                }
            }
            // Vertices are added in order around the shadow: inside edge points, then the boundary
            // piece; closing the polyline supplies the last side.
            var totalObsPolyline = new Polyline();
            using (var line = new Line(segment.StartPoint, segment.EndPoint))
            {
                switch (status)
                {
                        
                    case ObstructionStatus.CompletelyInside:

                        // For an edge fully inside, the edge ends are swapped when
                        // Check.IsPointOnLine reports the start point off the line from the
                        // sprinkler to the boundary piece's start, so the polygon runs S, piece
                        // start through piece end, E without crossing itself.
                        using (var tempLine = new Line(sprinklerPosition, shadowPolyline.StartPoint))
                        {
                            if (!Check.IsPointOnLine(line.StartPoint, tempLine))
                            {
                                var temp = line.StartPoint;
                                line.StartPoint = line.EndPoint;
                                line.EndPoint = temp;
                            }
                        }

                        totalObsPolyline.AddVertexAt(0, line.StartPoint.Convert2d());
                        MergeAtEnd(totalObsPolyline, shadowPolyline);
                        totalObsPolyline.AddVertexAt(totalObsPolyline.NumberOfVertices, line.EndPoint.Convert2d());
                        break;
                    // The inside start point is followed by the boundary piece; closing returns
                    // from the piece's last vertex to the start point.
                    case ObstructionStatus.StartPointInside:
                        totalObsPolyline.AddVertexAt(0, line.StartPoint.Convert2d());
                        MergeAtEnd(totalObsPolyline, shadowPolyline);
                        break;
                    case ObstructionStatus.EndPointInside:
                        totalObsPolyline.AddVertexAt(0, line.EndPoint.Convert2d());
                        MergeAtEnd(totalObsPolyline, shadowPolyline);
                        break;
                    // Only the boundary piece is added; the closing side is the chord between the
                    // two crossings, which lies along the obstruction edge.
                    case ObstructionStatus.BothEndsOutside:
                        MergeAtEnd(totalObsPolyline, shadowPolyline);
                        break;
                }
            }
            // Closed adds the segment from the last vertex back to the first, completing the
            // shadow outline.
            totalObsPolyline.Closed = true;
            try
            {
                // A failed conversion becomes an empty Region, which every caller filters out by
                // its Area check.
                return totalObsPolyline.ToRegion();
            }
            catch (System.Exception)
            {
                return new Region();
            }
            finally
            {
                // Both polylines are disposed whether or not the conversion succeeded.
                totalObsPolyline.Dispose();
                shadowPolyline.Dispose();
            }
        }

        /// <summary>
        /// Removes repeated vertices by comparing every pair of 2D points; because RemoveVertexAt
        /// shifts later vertices down, the vertex count is reread on each pass. For example, A, B,
        /// A loses its third vertex at i = 0, j = 2 and becomes A, B.
        /// </summary>
        static void ModifyShadowPolyline(Polyline shadowPolyline)
        {
            // Opened first so the vertex list can be edited as a plain chain before the polyline
            // is closed again.
            shadowPolyline.Closed = false;

            for (int i = 0; i < shadowPolyline.NumberOfVertices; i++)
            {
                for (int j = 0; j < shadowPolyline.NumberOfVertices; j++)
                {
                    if (shadowPolyline.GetPoint2dAt(i) == shadowPolyline.GetPoint2dAt(j) && i != j)
                    {
                        shadowPolyline.RemoveVertexAt(j);
                        var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
                        // Prints a message to the active document's command line for each vertex
                        // removed.
                        doc.Editor.WriteMessage("\nEqualPoint");


                    }
                }
            }

            shadowPolyline.Closed = true;
        }
        
        

        /// <summary>
        /// Same shadow construction as the LineSegment3d overload, but it works on the caller's
        /// Line and turns every failure into a System.Exception instead of returning an empty
        /// Region.
        /// </summary>
        static Region GetShadowRegion(Point3d startPointOnPCA, Point3d endPointOnPCA,
            ObstructionStatus status, Line obstruction, Polyline pcaPolyline, Point3d sprinklerPosition)
        {
            try
            {

                var param1 = pcaPolyline.GetParameterAtPoint(startPointOnPCA);
                var param2 = pcaPolyline.GetParameterAtPoint(endPointOnPCA);
                // Distinct drops a repeated parameter before sorting, so the split is asked for
                // one or two distinct cut points.
                var paramCol = new DoubleCollection((new[] { param1, param2 }).Distinct().OrderBy((x) => x).ToArray());


                using (var tempCollection = pcaPolyline.GetSplitCurves(paramCol))
                {
                    if (tempCollection.Count > 2)
                        throw new System.Exception("More than two shadow curves exist!");
                    // Both pieces are disposed when these using blocks end, including the chosen
                    // shadowPolyline.
                    using (var locpl1 = tempCollection[0] as Polyline)
                    using (var locpl2 = tempCollection[1] as Polyline)
                    {
                        Polyline shadowPolyline;
                        if (locpl1.NumberOfVertices == 2)
                        {
                            shadowPolyline = locpl1;
                        }
                        else if (locpl2.NumberOfVertices == 2)
                        {
                            shadowPolyline = locpl2;
                        }
                        else
                        {
                            // Same choice as the other overloads: the piece whose closed form
                            // contains the sprinkler is rejected, and locpl2 is tested if the test
                            // on locpl1 throws.
                            shadowPolyline = locpl1;
                            shadowPolyline.Closed = true;
                            try
                            {
                                if (Check.IsPointInside(shadowPolyline, sprinklerPosition))
                                {
                                    shadowPolyline = locpl2;
                                }
                            }
                            catch (System.Exception)
                            {
                                shadowPolyline = locpl2;
                                shadowPolyline.Closed = true;
                                if (Check.IsPointInside(shadowPolyline, sprinklerPosition))
                                {
                                    shadowPolyline = locpl1;
                                }
                            }

                            shadowPolyline.Closed = false;
                        }
                        using (var totalObsPolyline = new Polyline())
                        {
                            switch (status)
                            {
                                case ObstructionStatus.CompletelyInside:
                                    using (var tempLine = new Line(sprinklerPosition, shadowPolyline.StartPoint))
                                    {
                                        // The swap writes to the Line passed in, so the caller's
                                        // Line keeps the reversed direction afterwards.
                                        if (!Check.IsPointOnLine(obstruction.StartPoint, tempLine))
                                        {
                                            var temp = obstruction.StartPoint;
                                            obstruction.StartPoint = obstruction.EndPoint;
                                            obstruction.EndPoint = temp;
                                        }
                                    }

                                    totalObsPolyline.AddVertexAt(0, obstruction.StartPoint.Convert2d());
                                    MergeAtEnd(totalObsPolyline, shadowPolyline);
                                    totalObsPolyline.AddVertexAt(totalObsPolyline.NumberOfVertices, obstruction.EndPoint.Convert2d());
                                    break;
                                // Inside start point first, then the boundary piece; the closing
                                // side returns to the start point.
                                case ObstructionStatus.StartPointInside:
                                    totalObsPolyline.AddVertexAt(0,
                                        obstruction.StartPoint.Convert2d());
                                    MergeAtEnd(totalObsPolyline, shadowPolyline);
                                    break;
                                case ObstructionStatus.EndPointInside:
                                    totalObsPolyline.AddVertexAt(0,
                                        obstruction.EndPoint.Convert2d());
                                    MergeAtEnd(totalObsPolyline, shadowPolyline);
                                    break;
                                // Only the boundary piece is added; the closing chord lies along
                                // the obstruction between its two crossings.
                                case ObstructionStatus.BothEndsOutside:
                                    MergeAtEnd(totalObsPolyline, shadowPolyline);
                                    break;
                            }

                            totalObsPolyline.Closed = true;
                            // A conversion failure here propagates and is rethrown below as a
                            // System.Exception.
                            var answerRegion = totalObsPolyline.ToRegion();
                            totalObsPolyline.Dispose();
                            return answerRegion;
                        }
                    }
                }
            }
            catch (Autodesk.AutoCAD.Runtime.Exception e)
            {
                throw new System.Exception("\nRuntime exception" + e.Message);
            }
            catch (System.Exception e)
            {
                throw new System.Exception("\nRuntime exception" + e.Message);
            }
        }

        /// <summary>
        /// Instance version of the shadow construction: besides returning the Region, it keeps the
        /// closed polyline in ShadowPolylines and lists its repeated vertices.
        /// </summary>
        private Region GetShadowRegion(Point3d startPointOnPCA, Point3d endPointOnPCA,
            ObstructionStatus status, Line segment, Polyline pcaPolyline, Point3d sprinklerPosition,
            out List<Point3d> duplicates)
        {
            // Starts empty on every call, so only this edge's repeats are reported.
            duplicates = new List<Point3d>();
            var param1 = pcaPolyline.GetParameterAtPoint(startPointOnPCA);
            var param2 = pcaPolyline.GetParameterAtPoint(endPointOnPCA);
            // The parameters are put in increasing order for GetSplitCurves.
            var paramCol = new DoubleCollection(param1 < param2
                ? new double[] { param1, param2 }
                : new double[] { param2, param1 });
            Polyline shadowPolyline = null;
            using (var tempCollection = pcaPolyline.GetSplitCurves(paramCol))
            {
                // The boundary is expected to split into exactly two pieces.
                if (tempCollection.Count > 2)
                    throw new System.Exception("More than two shadow curves exist!");
                var locpl1 = tempCollection[0] as Polyline;
                var locpl2 = tempCollection[1] as Polyline;
                try
                {
                    // A two-vertex piece is chosen directly; otherwise the sprinkler inside test
                    // below decides.
                    if (locpl1.NumberOfVertices == 2)
                    {
                        shadowPolyline = locpl1;
                    }
                    else if (locpl2.NumberOfVertices == 2)
                    {
                        shadowPolyline = locpl2;
                    }
                    else
                    {
                        shadowPolyline = locpl1;
                        shadowPolyline.Closed = true;
                        try
                        {
                            if (Check.IsPointInside(shadowPolyline, sprinklerPosition))
                            {
                                shadowPolyline = locpl2;
                            }
                        }
                        catch (System.Exception)
                        {
                            shadowPolyline = locpl2;
                            shadowPolyline.Closed = true;
                            if (Check.IsPointInside(locpl2, sprinklerPosition))
                            {
                                shadowPolyline = locpl1;
                            }
                        }

                        shadowPolyline.Closed = false;
                    }
                }
                finally
                {
                    // The piece not chosen is disposed; the chosen one becomes part of the stored
                    // polygon and is not disposed here.
                    if (shadowPolyline == locpl1)
                    {
                        locpl2.Dispose();
                    }
                    else
                    {
                        locpl1.Dispose();
                    }
                }
            }
            var totalObsPolyline = new Polyline();
            using (var line = new Line(segment.StartPoint, segment.EndPoint))
            {
                switch (status)
                {
                    // The edge ends are swapped on a local copy of the segment when the start
                    // point is not on the line from the sprinkler to the boundary piece's start.
                    case ObstructionStatus.CompletelyInside:
                        using (var tempLine = new Line(sprinklerPosition, shadowPolyline.StartPoint))
                        {
                            if (!Check.IsPointOnLine(line.StartPoint, tempLine))
                            {
                                var temp = line.StartPoint;
                                line.StartPoint = line.EndPoint;
                                line.EndPoint = temp;
                            }
                        }

                        totalObsPolyline.AddVertexAt(0, line.StartPoint.Convert2d());
                        MergeAtEnd(totalObsPolyline, shadowPolyline);
                        totalObsPolyline.AddVertexAt(totalObsPolyline.NumberOfVertices, line.EndPoint.Convert2d());
                        break;
                    case ObstructionStatus.StartPointInside:
                        totalObsPolyline.AddVertexAt(0, line.StartPoint.Convert2d());
                        MergeAtEnd(totalObsPolyline, shadowPolyline);
                        break;
                    case ObstructionStatus.EndPointInside:
                        totalObsPolyline.AddVertexAt(0, line.EndPoint.Convert2d());
                        MergeAtEnd(totalObsPolyline, shadowPolyline);
                        break;
                    case ObstructionStatus.BothEndsOutside:
                        MergeAtEnd(totalObsPolyline, shadowPolyline);
                        break;
                }
            }
            // Closed adds the final side back to the first vertex before the duplicate scan and
            // the conversion.
            totalObsPolyline.Closed = true;
            try
            {
                // Every ordered pair with equal 2D points adds vertex i, so each repeat is listed
                // once per partner: vertices A, B, A give duplicates A, A, and three copies of one
                // point give six entries.
                for (int i = 0; i < totalObsPolyline.NumberOfVertices; i++)
                {
                    for (int j = 0; j < totalObsPolyline.NumberOfVertices; j++)
                    {
                        if (totalObsPolyline.GetPoint2dAt(i) == totalObsPolyline.GetPoint2dAt(j) && i != j)
                        {
                            duplicates.Add(totalObsPolyline.GetPoint3dAt(i));
                        }
                    }
                }

                // The polyline is stored before conversion, so it stays in ShadowPolylines even
                // when ToRegion throws and an empty Region is returned.
                ShadowPolylines.Add(totalObsPolyline);
                return totalObsPolyline.ToRegion();
            }
            catch (System.Exception)
            {
                return new Region();
            }
        }

        /// <summary>
        /// Finds the tangent points on the polyline as seen from the reference point.
        /// </summary>
        public static List<Point3d> FindTangentsOnPl(Polyline obstruction, Point3d refPoint)
        {
            // The tangent points are found as seen from refPoint.
            var tempfinder = new ShadowCalculator.TangentPointFinder(obstruction);
            var a = tempfinder.FindTangents(refPoint);
            // Builds a new list of Point3d from the X, Y and Z of each tangent point found.
            return a.ConvertAll(pt => new Point3d(pt.X, pt.Y, pt.Z));
        }

        /// <summary>
        /// Append end polyline to main polyline
        /// </summary>
        private static void MergeAtEnd(Polyline mainPolyline, Polyline extensionPolyline)
        {
            // Each vertex is appended with its bulge so arc segments of the PCA boundary keep
            // their curvature; start and end widths are zero.
            for (var i = 0; i < extensionPolyline.NumberOfVertices; i++)
            {
                var bulge = extensionPolyline.GetBulgeAt(i);
                // The last vertex's bulge would shape the segment after it, which becomes the
                // straight closing side, so it is set to 0. For example, bulges 0.5, 0.3 are
                // appended as 0.5, 0.
                if (i == extensionPolyline.NumberOfVertices - 1)
                {
                    bulge = 0;
                }

                mainPolyline.AddVertexAt(mainPolyline.NumberOfVertices, extensionPolyline.GetPoint2dAt(i),
                    bulge, 0, 0);
            }
        }
        
        /// <summary>
        /// Finds the two PCA boundary points that bound an edge's shadow and the edge's status. The
        /// first point is a crossing when one exists; the second is a crossing or the projected
        /// point that PointShooter.ExtendToPCA returns.
        /// </summary>
        private static (Point3d, Point3d, ObstructionStatus) GetPointsOnPCA(LineSegment3d obstructionSegment,
            Polyline pcaPolyline, Point3d sprinklerPosition)
        {
            // Both points start at the origin; when nothing is assigned they stay equal, and the
            // check at the end forces notIntersected.
            var startPointOnPCA = Point3d.Origin;
            var endPointOnPCA = Point3d.Origin;
            var status = ObstructionStatus.notIntersected;

            // IntersectWith works on entities, so the geometric segment is wrapped in a temporary
            // Line that is disposed before returning.
            var obstruction = new Line(obstructionSegment.StartPoint, obstructionSegment.EndPoint);

            var results = new Point3dCollection();
            // OnBothOperands keeps only crossings that lie on both the boundary and the edge
            // itself, not on their extensions.
            pcaPolyline.IntersectWith(obstruction, Intersect.OnBothOperands, results, (IntPtr)0, (IntPtr)0);
            switch (results.Count)
            {
                case 0:
                    // With no crossing, the edge is either fully inside or fully outside, so
                    // testing the start point alone decides which.
                    if (Check.IsPointInside(pcaPolyline, obstruction.StartPoint))
                    {
                        status = ObstructionStatus.CompletelyInside;
                        (startPointOnPCA, endPointOnPCA) = ShadowCalculator.PointShooter.ExtendToPCA(pcaPolyline, sprinklerPosition,
                            obstruction);
                    }

                    break;
                case 1:
                    // With one crossing, exactly one end is inside; the start point is tested, and
                    // otherwise the end point is taken as the inside one.
                    if (Check.IsPointInside(pcaPolyline, obstruction.StartPoint))
                    {
                        status = ObstructionStatus.StartPointInside;
                        var calculatedPointOnPCA = ShadowCalculator.PointShooter.ExtendToPCA(pcaPolyline, sprinklerPosition,
                            obstruction.StartPoint);
                        (startPointOnPCA, endPointOnPCA) = (results[0], calculatedPointOnPCA);
                    }
                    else
                    {
                        status = ObstructionStatus.EndPointInside;
                        var calculatedPointOnPCA = ShadowCalculator.PointShooter.ExtendToPCA(pcaPolyline, sprinklerPosition,
                            obstruction.EndPoint);
                        (startPointOnPCA, endPointOnPCA) = (results[0], calculatedPointOnPCA);
                    }

                    break;
                // Two crossings are used as they are; counts above two match no case and leave the
                // edge as notIntersected.
                case 2:
                    status = ObstructionStatus.BothEndsOutside;
                    (startPointOnPCA, endPointOnPCA) = (results[0], results[1]);
                    break;
            }
            // Equal boundary points would give a zero-length split, so the edge is treated as
            // casting no shadow.
            if (startPointOnPCA == endPointOnPCA)
            {
                status = ObstructionStatus.notIntersected;
            }

            obstruction.Dispose();
            return (startPointOnPCA, endPointOnPCA, status);
        }

        /// <summary>
        /// Same classification as the LineSegment3d overload, but it uses the caller's Line
        /// directly and leaves its disposal to the caller.
        /// </summary>
        private static (Point3d, Point3d, ObstructionStatus) GetPointsOnPCA(Line obstruction,
                Polyline pcaPolyline, Point3d sprinklerPosition)
        {
            var startPointOnPCA = Point3d.Origin;
            var endPointOnPCA = Point3d.Origin;
            var status = ObstructionStatus.notIntersected;
            var results = new Point3dCollection();
            // Only crossings lying on both the boundary and the edge segment are counted.
            pcaPolyline.IntersectWith(obstruction, Intersect.OnBothOperands, results, (IntPtr)0, (IntPtr)0);
            switch (results.Count)
            {
                case 0:
                    // With no crossing, the start point alone decides whether the whole edge is
                    // inside.
                    if (Check.IsPointInside(pcaPolyline, obstruction.StartPoint))
                    {
                        status = ObstructionStatus.CompletelyInside;
                        (startPointOnPCA, endPointOnPCA) = ShadowCalculator.PointShooter.ExtendToPCA(pcaPolyline, sprinklerPosition,
                            obstruction);
                    }

                    break;
                case 1:
                    // One crossing: a start point that is not inside means the end point is the
                    // one projected to the boundary.
                    if (Check.IsPointInside(pcaPolyline, obstruction.StartPoint))
                    {
                        status = ObstructionStatus.StartPointInside;
                        var calculatedPointOnPCA = ShadowCalculator.PointShooter.ExtendToPCA(pcaPolyline, sprinklerPosition,
                            obstruction.StartPoint);
                        (startPointOnPCA, endPointOnPCA) = (results[0], calculatedPointOnPCA);
                    }
                    else
                    {
                        status = ObstructionStatus.EndPointInside;
                        var calculatedPointOnPCA = ShadowCalculator.PointShooter.ExtendToPCA(pcaPolyline, sprinklerPosition,
                            obstruction.EndPoint);
                        (startPointOnPCA, endPointOnPCA) = (results[0], calculatedPointOnPCA);
                    }

                    break;
                // The two crossings are used directly; any other count leaves the status at
                // notIntersected.
                case 2:
                    status = ObstructionStatus.BothEndsOutside;
                    (startPointOnPCA, endPointOnPCA) = (results[0], results[1]);
                    break;
            }
            // Coinciding boundary points, including the untouched origin defaults, mark the edge
            // as casting no shadow.
            if (startPointOnPCA == endPointOnPCA)
            {
                status = ObstructionStatus.notIntersected;
            }

            return (startPointOnPCA, endPointOnPCA, status);
        }
    }
}
