/*
 * Trims drawn pipe polylines where they pass under a riser block reference, and replaces each one
 * with shorter polylines that stop at the block's padded outline. TrimInsideRiser selects
 * lightweight polylines crossing the pipe line's extents and keeps those that touch or lie inside
 * the block's bounding rectangle. For each kept polyline, GetPoints finds where the padded
 * rectangle cuts it and which part lies inside. Then the matching drawn pipes are removed and
 * replacements are appended, copying the width, colour and layer of the first match. The lookup
 * helpers open objects through the top transaction, so they must run while an outer transaction is
 * open.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.BoundaryRepresentation;
using NSVLibUtils;
using Document = Autodesk.AutoCAD.ApplicationServices.Document;

namespace PipeApp
{
    class PipeTrimer
    {
        /// <summary>
        /// Tells which part of a pipe line falls inside the padded block outline: nothing, the
        /// start end, the end end, or a middle stretch with both ends outside.
        /// </summary>
        public enum SideInBlockRef
        {
            None   = 0,
            Start  = 1,
            Middle = 2,
            End    = 3
        }
        /// <summary>
        /// Runs in the active document inside a single transaction that is committed at the end. A
        /// polyline whose endpoints match shouldNotTrim's line, in either order, is left untouched.
        /// </summary>
        public static void TrimInsideRiser(Line pipeLine, BlockReference blkRef, IPipe shouldNotTrim = null)
        {
            Document? acDoc = Application.DocumentManager.MdiActiveDocument;
            Database db = acDoc.Database;
            Editor ed = acDoc.Editor;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                SelectionFilter filter = new SelectionFilter(new[] { new TypedValue((int)DxfCode.Start, "LWPOLYLINE") });
                Point3d minPoint       = pipeLine.GeometricExtents.MinPoint;
                Point3d maxPoint       = pipeLine.GeometricExtents.MaxPoint;
                // The crossing window is the pipe line's bounding box, so only polylines crossing
                // or inside that box are candidates.
                PromptSelectionResult selectSetPoints = ed.SelectCrossingWindow(minPoint, maxPoint, filter);

                if (selectSetPoints.Status is not PromptStatus.OK)
                {
                    return;
                }

                // This rectangle uses the block's raw extents without the dynamic padding that
                // GetPoints adds; it only decides whether a polyline reaches the block at all.
                var overkill            = blkRef.GeometricExtents;
                var range               = new Polyline(4);
                range.AddVertexAt(0, new Point2d(overkill.MinPoint.X, overkill.MinPoint.Y), 0.0, 0.0, 0.0);
                range.AddVertexAt(1, new Point2d(overkill.MaxPoint.X, overkill.MinPoint.Y), 0.0, 0.0, 0.0);
                range.AddVertexAt(2, new Point2d(overkill.MaxPoint.X, overkill.MaxPoint.Y), 0.0, 0.0, 0.0);
                range.AddVertexAt(3, new Point2d(overkill.MinPoint.X, overkill.MaxPoint.Y), 0.0, 0.0, 0.0);
                range.Closed            = true;

                foreach (ObjectId id in selectSetPoints.Value.GetObjectIds())
                {
                    if (tr.GetObject(id, OpenMode.ForWrite) is Polyline pipe)
                    {
                        var colPoints = new Point3dCollection();
                        pipe.IntersectWith(range, Intersect.OnBothOperands, colPoints, IntPtr.Zero, IntPtr.Zero);
                        // oldLine joins only the polyline's first and last points, so any vertices
                        // in between play no part in the trimming.
                        var oldLine = new Line(pipe.StartPoint, pipe.EndPoint);

                        // Because && binds tighter than ||, a polyline qualifies if it crosses the
                        // rectangle, or if both of its ends lie inside it.
                        if (colPoints.Count is not 0 ||
                            NSVLibUtils.Check.IsPointInside(range, pipe.StartPoint) &&
                            NSVLibUtils.Check.IsPointInside(range, pipe.EndPoint)) 
                        {
                            // Endpoints are compared in both orders, so a reversed copy of the
                            // protected pipe is also skipped.
                            if (shouldNotTrim is null || 
                                !(oldLine.StartPoint == shouldNotTrim.PipeLine.StartPoint && oldLine.EndPoint == shouldNotTrim.PipeLine.EndPoint) &&
                                !(oldLine.StartPoint == shouldNotTrim.PipeLine.EndPoint   && oldLine.EndPoint == shouldNotTrim.PipeLine.StartPoint)
                                ) 
                            {
                                var newPipeLines = new List<Line>() { oldLine };
                                // GetPoints returns one cut point for Start or End and two for
                                // Middle. With None the line stays whole, but it is still removed
                                // and redrawn below.
                                var points       = GetPoints(newPipeLines.Last(), blkRef, out SideInBlockRef sideInBlock);
                                if (sideInBlock == SideInBlockRef.Start)
                                {
                                    newPipeLines.Last().StartPoint = points[0];
                                }
                                else if (sideInBlock == SideInBlockRef.End)
                                {
                                    newPipeLines.Last().EndPoint   = points[0];
                                }
                                else if (sideInBlock == SideInBlockRef.Middle)
                                {
                                    // For a line from (0,0) to (10,0) and a padded rectangle
                                    // spanning x 4 to 6, points are (4,0) and (6,0), giving pieces
                                    // (0,0)-(4,0) and (6,0)-(10,0).
                                    Line line1 = new Line(newPipeLines.Last().StartPoint, points[0]);
                                    Line line2 = new Line(points[1], newPipeLines.Last().EndPoint);
                                    newPipeLines.RemoveAt(newPipeLines.Count - 1);
                                    newPipeLines.Add(line1);
                                    newPipeLines.Add(line2);
                                }
                                // The first drawn pipe lying on oldLine supplies the width, colour
                                // and layer for every replacement piece.
                                var oldPipe = GetCorespondingPrettyPipe(oldLine, db);

                                // When no drawn pipe matches, this polyline is skipped and the
                                // remaining ones are still processed.
                                if (oldPipe is null)
                                    continue;


                                // Old drawn pipes are removed before the pieces are appended.
                                // Every piece lies on oldLine, so a lookup made later would also
                                // match them.
                                RemoveOldPrettyPipes(oldLine);
                                foreach (var newLine in newPipeLines)
                                    AddPrettyPipeToCurrentSpace(tr, newLine, oldPipe);
                            }
                        }
                    }
                }
                // Committing keeps the appended polylines and the write-opened objects. If an
                // exception escapes before this point, disposing the transaction aborts those
                // changes.
                tr.Commit();
            }
        }

        /// <summary>
        /// Collects every drawn pipe lying on pipeLine in a nested transaction. It then hands their
        /// ids to ObjectsUtils.RemoveObject after that transaction is committed.
        /// </summary>
        private static void RemoveOldPrettyPipes(Line pipeLine) {
            Document? acDoc = Application.DocumentManager.MdiActiveDocument;
            Database db     = acDoc.Database;
            IEnumerable<Polyline> oldPipeList;
            using (Transaction tr = db.TransactionManager.StartTransaction()) {
                oldPipeList = GetCorespondingPrettyPipeList(pipeLine, db);
                tr.Commit();
            }
            var idCol = new ObjectIdCollection();
            foreach(var pipe in oldPipeList) {
                idCol.Add(pipe.ObjectId);
            }
            ObjectsUtils.RemoveObject(db, idCol);
            return;
        }

        /// <summary>
        /// Builds a two-vertex polyline along pipe in the caller's transaction and appends it to
        /// the current space. Its endpoints are projected onto a plane through the origin whose
        /// normal is the current UCS Z axis.
        /// </summary>
        private static void AddPrettyPipeToCurrentSpace(Transaction tr, Line pipe, Polyline oldPrettyPipe) {
            Autodesk.AutoCAD.EditorInput.Editor acDocEd = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;

            double width        = 0.0;

            Matrix3d ed         = acDocEd.CurrentUserCoordinateSystem;
            Point3d origin      = new Point3d(0.0, 0.0, 0.0);
            Vector3d normal     = new Vector3d(0.0, 0.0, 1.0);

            normal              = normal.TransformBy(ed);
            Autodesk.AutoCAD.Geometry.Plane plane  = new Autodesk.AutoCAD.Geometry.Plane(origin, normal);

            Document? acDoc   = Application.DocumentManager.MdiActiveDocument;
            Database acCurDb    = acDoc.Database;
            
            BlockTableRecord btr    = tr.GetObject(acCurDb.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;
            
            if(oldPrettyPipe is Polyline pipePl) {
                // The old pipe's start width at vertex 0 is used as a constant width at both ends
                // of the new polyline.
                width               = pipePl.GetStartWidthAt(0);
            }
            var polyline             = new Polyline();
            polyline.AddVertexAt(0, pipe.StartPoint.Convert2d(plane), 0, width, width);
            polyline.AddVertexAt(1, pipe.EndPoint.Convert2d(plane), 0, width, width);
            polyline.ColorIndex     = oldPrettyPipe.ColorIndex;
            polyline.Layer          = oldPrettyPipe.Layer;
            btr.AppendEntity(polyline);
            tr.AddNewlyCreatedDBObject(polyline, true);
            return;
        }

        /// <summary>
        /// Grows the block's extents by the absolute value of each component of the dynamic vector.
        /// For example, extents (0,0)-(2,2) with vector (-1,0,0) become the rectangle (-1,0)-(3,2).
        /// It then intersects the pipe with that rectangle and tests each end for containment to
        /// pick a SideInBlockRef.
        /// </summary>
        private static List<Point3d> GetPoints(Line pipe, BlockReference blkRef, out SideInBlockRef sideInBlock) {
            Document? acDoc = Application.DocumentManager.MdiActiveDocument;
            Database db     = acDoc.Database;
            var pointList   = new List<Point3d>();

            Extents3d extents = LocalUtils.GetGeometricExtents(blkRef);
            Vector3d dynamicVector = FindDynamicVector(blkRef);
            var padding            = new Vector3d(Math.Abs(dynamicVector.X), Math.Abs(dynamicVector.Y), Math.Abs(dynamicVector.Z));
            Point3d point1         = extents.MinPoint.Add(-padding);
            Point3d point2         = extents.MaxPoint.Add(padding);
            var overkill = new Polyline(4);
            overkill.AddVertexAt(0, new Point2d(point1.X, point1.Y), 0.0, 0.0, 0.0);
            overkill.AddVertexAt(1, new Point2d(point2.X, point1.Y), 0.0, 0.0, 0.0);
            overkill.AddVertexAt(2, new Point2d(point2.X, point2.Y), 0.0, 0.0, 0.0);
            overkill.AddVertexAt(3, new Point2d(point1.X, point2.Y), 0.0, 0.0, 0.0);
            overkill.Closed = true;

            // A region built from the rectangle lets the Brep point-containment test below decide
            // whether a pipe end is inside it.
            Region? regionObj = Region.CreateFromCurves(new DBObjectCollection { overkill })[0] as Region;  //Constructing region from simple polyline

            var pointCol = new Point3dCollection();
            pipe.IntersectWith(overkill, Intersect.OnBothOperands, pointCol, IntPtr.Zero, IntPtr.Zero);     //Finding intersection points between line and rectangle
            var pointsColFromIntersect = new List<Point3d>();
            foreach (Point3d point in pointCol)
            {
                pointsColFromIntersect.Add(point);
            }
            sideInBlock = SideInBlockRef.None;
            // No intersection gives None and an empty list, even when the whole line lies inside
            // the rectangle.
            if (pointsColFromIntersect.Count == 0)
            {
                sideInBlock = SideInBlockRef.None;
                return pointList;
            }
            if (pointsColFromIntersect.Count > 0 )
            {
                if (regionObj is not null)
                {
                    using (Brep brep = new Brep(regionObj))
                    {
                        if (brep is not null)
                        {
                            using (var solv = brep.GetPointContainment(pipe.StartPoint, out PointContainment res))    //Checking if start point of given line in inside region
                            {
                                // A Face returned by the containment test means the start point
                                // lies inside. The kept cut point is the intersection nearest the
                                // end point, which is where the trimmed line will begin.
                                if (solv is Autodesk.AutoCAD.BoundaryRepresentation.Face)
                                {
                                    sideInBlock            = SideInBlockRef.Start;
                                    Point3d pointToAddList = pointsColFromIntersect.OrderBy(p => p.DistanceTo(pipe.EndPoint)).First();

                                    pointList.Add(pointToAddList);
                                }
                            }

                            using (var solvEnd = brep.GetPointContainment(pipe.EndPoint, out PointContainment resEnd))   //Checking if end point of given line in inside region
                            {
                                if (solvEnd is Autodesk.AutoCAD.BoundaryRepresentation.Face)
                                {
                                    sideInBlock = SideInBlockRef.End;
                                    Point3d pointToAddList = pointsColFromIntersect.OrderBy(p => p.DistanceTo(pipe.StartPoint)).First();

                                    pointList.Add(pointToAddList);
                                }
                            }
                        }
                    }
                }
            }
            // Neither end is inside, so the stretch between the intersection nearest the start and
            // the one nearest the end is cut out. With a single intersection, both points are the
            // same.
            if (sideInBlock is SideInBlockRef.None && pointsColFromIntersect.Count > 0)
            {
                sideInBlock             = SideInBlockRef.Middle;
                Point3d pointToAddList1 = pointsColFromIntersect.OrderBy(p => p.DistanceTo(pipe.StartPoint)).First();  //giving points minimal distance to chosen Line
                Point3d pointToAddList2 = pointsColFromIntersect.OrderBy(p => p.DistanceTo(pipe.EndPoint)).First();

                pointList = new List<Point3d>() { pointToAddList1, pointToAddList2 };
            }
            return pointList;
        }

        /// <summary>
        /// Returns a unit vector along the block's rotation in the XY plane, scaled by the first
        /// dynamic property whose name contains "Dist". For example, a rotation of π/2 with a Dist
        /// of 5 gives (0,5,0). Non-dynamic blocks, and blocks without such a property, give the
        /// zero vector.
        /// </summary>
        private static Vector3d FindDynamicVector(BlockReference blkRef)
        {
            if (!blkRef.IsDynamicBlock)
                return new Vector3d(0.0, 0.0, 0.0);

            Vector3d dynamicVector;
            Vector3d angle = Vector3d.XAxis;
            angle = angle.RotateBy(blkRef.Rotation, Vector3d.ZAxis);
            dynamicVector = angle.GetNormal();
            foreach (DynamicBlockReferenceProperty property in blkRef.DynamicBlockReferencePropertyCollection)
            {
                if (property.PropertyName.Contains("Dist"))
                {
                    // The cast unboxes the property value, so it must be stored as a double.
                    angle = dynamicVector * (double)property.Value;
                    return angle;
                }
            }
            return new Vector3d(0.0, 0.0, 0.0);
        }
        /// <summary>
        /// Returns the first drawn pipe lying on ln, or null when there is none. The lookup runs in
        /// a transaction nested under the caller's.
        /// </summary>
        public static Polyline GetCorespondingPrettyPipe(Line ln, Database db) {
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                Polyline selectedPipe = GetCorespondingPrettyPipeList(ln, db).FirstOrDefault();

                tr.Commit();
                return selectedPipe;
            }
        }

        /// <summary>
        /// Candidates come from FilterSelection.GetPrettyPipe, and a null result is treated as
        /// empty. A candidate is kept when the midpoint of its first segment lies on ln. Objects
        /// are opened through TopTransaction, so the caller must already have a transaction open.
        /// </summary>
        public static IEnumerable<Polyline> GetCorespondingPrettyPipeList(Line ln, Database db) {
            List<Polyline> selectedPipe = new();

            Editor ed = Application.DocumentManager.GetDocument(db).Editor;

            (ln.Clone() as Line).ColorIndex = 3;

            db.Pdmode = 34;

            ObjectIdCollection idCol = FilterSelection.GetPrettyPipe(ed);
            if (idCol is null) {
                idCol = new ObjectIdCollection();
            }

            Transaction tr = db.TransactionManager.TopTransaction;

            foreach (Autodesk.AutoCAD.DatabaseServices.ObjectId id in idCol) {
                Polyline i = tr.GetObject(id, OpenMode.ForWrite) as Polyline;
                if (NSVLibUtils.Check.IsPointOnLine(i.GetLineSegmentAt(0).MidPoint, ln)) {
                    selectedPipe.Add(i);
                }
            }
            return selectedPipe;
        }
    }
}
