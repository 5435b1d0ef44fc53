/*
 * Builds a rotated rectangle around a polyline at a given angle and then re-centres it on a
 * supplied point. GetOrientedBoundingBox chains three steps. ComputeOrientedBoundingBox rotates
 * the vertices into the angle's frame, takes their axis-aligned extents and rotates the four
 * corners back. DrawBoudningBox turns those corners into a closed polyline, and
 * ModifyAccoringToCenter grows that rectangle so it is symmetric about the centre. RotatePoint is
 * the shared 2D rotation, and every output point lies at Z = 0.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.DatabaseServices;
using Gile.AutoCAD.R20.Geometry;
namespace SprinklerCoverage
{
    public class BoundingBox
    {
        /// <summary>
        /// degree is in degrees. centroid is both the pivot for the rotation and the centre of the
        /// result, which is a new closed four-vertex polyline that is not added to any database.
        /// </summary>
        public static Polyline GetOrientedBoundingBox(Polyline pline, Point3d centroid, double degree)
        {
            return ModifyAccoringToCenter(
                     DrawBoudningBox(ComputeOrientedBoundingBox(pline, centroid, degree))
                     , centroid);
        }
        private static List<Point3d> ComputeOrientedBoundingBox(Polyline pline, Point3d center, double angleDegrees)
        {
            // Rotating by the negative angle aligns the requested direction with the X axis, so a
            // plain min/max over X and Y gives the rectangle in that frame; only vertex positions
            // are read.
            double angleRadians = angleDegrees * Math.PI / 180;
            List<Point3d> rotatedPoints = new List<Point3d>();

            // Rotate each point of the polyline by the negative of the specified angle
            for (int i = 0; i < pline.NumberOfVertices; i++)
            {
                Point2d pt = pline.GetPoint2dAt(i);
                Point3d rotatedPt = RotatePoint(pt, center, -angleRadians);
                rotatedPoints.Add(rotatedPt);
            }

            // Find the min and max x and y coordinates
            double minX = double.MaxValue, minY = double.MaxValue;
            double maxX = double.MinValue, maxY = double.MinValue;
            foreach (Point3d pt in rotatedPoints)
            {
                if (pt.X < minX) minX = pt.X;
                if (pt.Y < minY) minY = pt.Y;
                if (pt.X > maxX) maxX = pt.X;
                if (pt.Y > maxY) maxY = pt.Y;
            }

            // Create the four corners of the bounding box
            List<Point3d> box = new List<Point3d>
            {
                new Point3d(minX, minY, 0),
                new Point3d(maxX, minY, 0),
                new Point3d(maxX, maxY, 0),
                new Point3d(minX, maxY, 0)
            };

            // Compute the dimensions and area of the bounding box
            double width = Math.Round(maxX - minX);
            double height = Math.Round(maxY - minY);
            double area = Math.Round(width * height);



            // Rotate the bounding box points back to their original orientation
            for (int i = 0; i < box.Count; i++)
            {
                // Rotating the corners back by the positive angle restores the original
                // orientation. The order min/min, max/min, max/max, min/max survives, so segment 0
                // runs along the rotated X axis and segment 1 along the rotated Y axis.
                box[i] = RotatePoint(new Point2d(box[i].X, box[i].Y), center, angleRadians);
            }



            // Return the bounding box points
            return box;
        }
        /// <summary>
        /// Counterclockwise rotation by angle radians about center: translate to the origin,
        /// rotate, then translate back. Example: (1,0) about (0,0) by π/2 gives (0,1), up to
        /// rounding.
        /// </summary>
        private static Point3d RotatePoint(Point2d pt, Point3d center, double angle)
        {
            double cosAngle = Math.Cos(angle);
            double sinAngle = Math.Sin(angle);

            double translatedX = pt.X - center.X;
            double translatedY = pt.Y- center.Y;

            double rotatedX = translatedX * cosAngle - translatedY * sinAngle;
            double rotatedY = translatedX * sinAngle + translatedY * cosAngle;

            return new Point3d(rotatedX + center.X, rotatedY + center.Y, 0);
           
        }

        /// <summary>
        /// Adds the corners in list order with zero bulge and zero widths, then closes the polyline
        /// so the last corner joins the first.
        /// </summary>
        private static Polyline DrawBoudningBox(List<Point3d> corners)
        {
            Polyline polyline = new Polyline();
            for (int i = 0; i < corners.Count; i++)
            {
                polyline.AddVertexAt(i, new Point2d(corners[i].X, corners[i].Y), 0, 0, 0);
            }
            polyline.Closed = true;
            return polyline;
        }

        /// <summary>
        /// For each of the first two edges, projects center onto the edge's infinite line and keeps
        /// the larger distance from that foot to either end as the half-extent; the corners are
        /// center ± vec1 ± vec2. Example: edge (0,0)-(10,0) with center (3,2) gives foot (3,0) and
        /// distances 3 and 7, so the half-extent is 7 and the new box spans X from -4 to 10, still
        /// containing the original edge.
        /// </summary>
        private static Polyline ModifyAccoringToCenter(Polyline initialBoundingBox, Point3d center)
        {
            Line line = new Line(initialBoundingBox.GetLineSegmentAt(0).StartPoint, initialBoundingBox.GetLineSegmentAt(0).EndPoint);
            var closestPoint = line.GetClosestPointTo(center, true);
            var distance = Math.Max(closestPoint.DistanceTo(line.StartPoint)
                , closestPoint.DistanceTo(line.EndPoint));

            var normalVector = line.StartPoint.GetVectorTo(line.EndPoint).GetNormal();
            line = new Line(closestPoint.Add(normalVector * distance),
                closestPoint.Add(-normalVector * distance));
            line.ColorIndex = 3;

            Line line1 = new Line(initialBoundingBox.GetLineSegmentAt(1).StartPoint, initialBoundingBox.GetLineSegmentAt(1).EndPoint);
            var closest = line1.GetClosestPointTo(center, true);
            distance = Math.Max(closest.DistanceTo(line1.StartPoint)
                , closest.DistanceTo(line1.EndPoint));

            normalVector = line1.StartPoint.GetVectorTo(line1.EndPoint).GetNormal();
            line1 = new Line(closest.Add(normalVector * distance),
                closest.Add(-normalVector * distance));
            line1.ColorIndex = 1;

            // vec1 and vec2 are the half-extent vectors along the two edge directions. Their signs
            // only relabel corners, because all four sign combinations are used below.
            Vector3d vec1 = closestPoint.GetVectorTo(line.EndPoint);
            Vector3d vec2 = closest.GetVectorTo(line1.EndPoint);



            Polyline r = new Polyline();
            var corner1 = center.Add(vec1 + vec2).Convert2d();
            var corner2 = center.Add(-vec1 + vec2).Convert2d();
            var corner3 = center.Add(-vec1 - vec2).Convert2d();
            var corner4 = center.Add(vec1 - vec2).Convert2d();
            r.AddVertexAt(0, corner1, 0, 0, 0);
            r.AddVertexAt(1, corner2, 0, 0, 0);
            r.AddVertexAt(2, corner3, 0, 0, 0);
            r.AddVertexAt(3, corner4, 0, 0, 0);

            r.Closed = true;
            return r;

        }       
    }
}
