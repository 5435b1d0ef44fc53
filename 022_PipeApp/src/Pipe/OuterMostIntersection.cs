/*
 * Finds where a pipe line crosses the drawn geometry of a block reference and reports which part
 * of the pipe lies in the block. GetAllIntersectingPoints explodes the block and gathers every
 * intersection with the line. GetPoints then tests each pipe end against a rectangle built from
 * the block's extents, picks one or two intersections accordingly and sets sideInBlock to match.
 */
using Autodesk.AutoCAD.BoundaryRepresentation;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using Color = Autodesk.AutoCAD.Colors.Color;
using Face = Autodesk.AutoCAD.BoundaryRepresentation.Face;

namespace Pipe
{
    public static class OuterMostIntersection
    {
        public static List<Point3d> GetPoints(Line pipe, BlockReference blkRef, out SideInBlockRef sideInBlock)
        {
            List<Point3d> outerPoints = new List<Point3d>();
            Extents3d blkEx = blkRef.GeometricExtents;
            // This is the axis-aligned bounding rectangle of the block, flattened to the XY plane;
            // for a rotated block it can cover more than the block's shape.
            Polyline exPoly = new Polyline(4);
            exPoly.AddVertexAt(0, new Point2d(blkEx.MinPoint.X, blkEx.MinPoint.Y), 0, 0, 0);
            exPoly.AddVertexAt(1, new Point2d(blkEx.MaxPoint.X, blkEx.MinPoint.Y), 0, 0, 0);
            exPoly.AddVertexAt(2, new Point2d(blkEx.MaxPoint.X, blkEx.MaxPoint.Y), 0, 0, 0);
            exPoly.AddVertexAt(3, new Point2d(blkEx.MinPoint.X, blkEx.MaxPoint.Y), 0, 0, 0);
            exPoly.Closed = true;

            // The rectangle becomes a region so a Brep can answer point containment for the pipe
            // ends.
            DBObjectCollection regionColl = Region.CreateFromCurves(new DBObjectCollection { exPoly });
            Region region = regionColl[0] as Region;

            List<Point3d> allIntersectPoints = GetAllIntersectingPoints(pipe, blkRef);

            // if there is no intersecting points return empty list
            sideInBlock = SideInBlockRef.None;
            if (allIntersectPoints.Count == 0)
            {
                sideInBlock = SideInBlockRef.None;
                return outerPoints;
            }



            if (allIntersectPoints.Count > 0)
            {
                using (Brep br = new Brep(region))
                {
                    if (br != null)
                    {
                        // Only a Face result counts as the start lying inside the rectangle; the
                        // intersection nearest the far end is then the one where the pipe leaves
                        // the block.
                        using (var pointStartSubEnt = br.GetPointContainment(pipe.StartPoint, out _))
                        {
                            if (pointStartSubEnt is Face)
                            {
                                sideInBlock = SideInBlockRef.Start;
                                Point3d outerPoint = allIntersectPoints
                                .OrderBy(p => p.DistanceTo(pipe.EndPoint))
                                .First();

                                outerPoints.Add(outerPoint);
                            }
                        }

                        // Runs even when the start was inside, so with both ends inside the list
                        // gets two points and sideInBlock ends as End.
                        using (var pointEndSubEnt = br.GetPointContainment(pipe.EndPoint, out _))
                        {
                            if (pointEndSubEnt is Face)
                            {
                                sideInBlock = SideInBlockRef.End;
                                Point3d outerPoint = allIntersectPoints
                                .OrderBy(p => p.DistanceTo(pipe.StartPoint))
                                .First();

                                outerPoints.Add(outerPoint);
                            }
                        }
                    }
                }
            }




            // get closest
            if (sideInBlock == SideInBlockRef.None && allIntersectPoints.Count > 0)
            {
                // Neither end is inside, so the pipe passes through, and the two kept points are
                // the crossings nearest each end. Example: a pipe from (0,0) to (10,0) crossing
                // block edges at x=4 and x=6 gives [4,6]; with a single crossing, both entries are
                // the same point.
                sideInBlock = SideInBlockRef.Middle;

                Point3d first = allIntersectPoints
                                .OrderBy(p => p.DistanceTo(pipe.StartPoint))
                                .First();

                Point3d second = allIntersectPoints
                                .OrderBy(p => p.DistanceTo(pipe.EndPoint))
                                .First();

                outerPoints = new List<Point3d> { first , second };
            }

            return outerPoints;
        }

        private static List<Point3d> GetAllIntersectingPoints(Line line, BlockReference blk)
        {
            List<Point3d> insPoints = new List<Point3d> { };
            using (DBObjectCollection coll = new DBObjectCollection())
            {
                blk.Explode(coll);
                foreach (DBObject item in coll)
                {
                    // An entity whose cast or intersection throws is passed over so the rest of
                    // the block is still checked.
                    try
                    {
                        var entity = (Entity)item;
                        // Hatches and attribute definitions are skipped, so fills and attribute
                        // definitions add no crossings.
                        if (
                            entity.GetType() != typeof(Hatch)
                            && entity.GetType() != typeof(AttributeDefinition)
                            )
                        {
                            
                            Point3dCollection intsectCol = new Point3dCollection();


                            // OnBothOperands keeps only points on the actual line segment and the
                            // actual entity, with neither extended.
                            line.IntersectWith(entity, Intersect.OnBothOperands, intsectCol, IntPtr.Zero, IntPtr.Zero);

                            foreach (Point3d pnt in intsectCol)
                            {
                                insPoints.Add(pnt);
                            }



                            item.Dispose();
                        }
                    }
                    catch
                    {

                    }
                }
            }

            return insPoints;
        }
    }
}
