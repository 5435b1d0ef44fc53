/*
 * Finds the part of the room a sprinkler is responsible for, and the rectangle around the
 * sprinkler that fits it. For each neighbour, a wall-to-wall line on the perpendicular bisector is
 * drawn into the database. The sprinkler block is hidden, and a boundary trace from its position
 * yields the share polyline; the bisectors are then erased. Every whole-degree orientation of an
 * oriented bounding box is then tried. If any box fits within spacing and coverage, the smallest
 * fitting one is kept and SprinklerCanCover becomes true; otherwise the smallest box overall is
 * kept.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using PelnoFen.Enums;
using NSVLibUtils;
using NSVLibUtils.Welmebex;
using SprinklerCoverage;
using System;

namespace SprinklerCoverage.Sprinkler
{
    public class RegionToCover
    {
        private Document _doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
        public Polyline SprinklerSharePolyline { get; private set; }
        public Polyline BoundingBox { get; private set; }
        public bool SprinklerCanCover;
        public RegionToCover(PendentSprinkler sprinkler)
        {
            // Starts as a fresh Hatch so the finally block has an object to read an ObjectId from,
            // even when an exception comes before the real hatch is drawn.
            Hatch hatch = new Hatch();
            try
            {
                
                ObjectIdCollection bisectorLines = new ObjectIdCollection();
                // One bisector per neighbour; with no neighbours, the trace is bounded by the
                // walls alone.
                foreach(PendentSprinkler neighbour in sprinkler.NeighbourSprinklers)
                {
                    Line perpendicularBisector = CreatePerPendicularBisector(neighbour.BlockRef, sprinkler);
                    var perpendicularBisectorId = ObjectsUtils.DrawObjects(_doc.Database, perpendicularBisector);
                    bisectorLines.Add((ObjectId)perpendicularBisectorId[0]);
                }
                // Restored in finally, so the block reappears even when tracing or the search
                // throws.
                sprinkler.Visible = false;
                SprinklerSharePolyline = TraceBoundary(sprinkler, bisectorLines);
                // TraceBoundary returns null unless exactly one curve was traced and that curve is
                // a Polyline.
                if(SprinklerSharePolyline == null)
                {
                    throw new ArgumentException("could not find any boundary for one or more sprinklera!");
                }
                // This hatch exists in the database only for the rest of the constructor; finally
                // erases it.
                hatch = Utilities.ToHatch(Utilities.ToRegion(SprinklerSharePolyline), 150, 70);
                ObjectsUtils.DrawObjects(_doc.Database, hatch);
                if(FoundValidMinimums(SprinklerSharePolyline, sprinkler, out var unevaluatedMinimumAngle, out var validMinimumAngle))
                {
                    BoundingBox = SprinklerCoverage.BoundingBox.GetOrientedBoundingBox(SprinklerSharePolyline, sprinkler.Position, validMinimumAngle);
                    SprinklerCanCover = true;
                }
                else
                {
                    // No box satisfied the limits, so the smallest box found at any angle is used
                    // and SprinklerCanCover stays false.
                    BoundingBox = SprinklerCoverage.BoundingBox.GetOrientedBoundingBox(SprinklerSharePolyline, sprinkler.Position, unevaluatedMinimumAngle);

                }                
            }    
            finally
            {
                sprinkler.Visible = true;
                Database db = _doc.Database;
                ObjectIdCollection hatchCollection = new ObjectIdCollection();
                hatchCollection.Add(hatch.ObjectId);
                ObjectsUtils.RemoveObject(db, hatchCollection);
            }
        }

        /// <summary>
        /// Sweeps the angles 0 to 359 and tracks two winners. unevaluatedMinimumAngle is the angle
        /// of the smallest box by raw area. validMinimumAngle is the angle of the best box that
        /// passes IsBoundingBoxValid. Both default to 0.
        /// </summary>
        private bool FoundValidMinimums(Polyline notCovered, PendentSprinkler sprinkler, out double unevaluatedMinimumAngle, out double validMinimumAngle)
        {
            try
            {
                bool minimumFound = false;
                double minimumArea=  double.MaxValue;
                // The limit starts at the coverage and drops to each accepted area, so later
                // angles must be no larger. With coverage 21000000, a valid 18000000 box at 10°
                // makes a 19000000 box at 40° fail. Because the check is on rounded area and uses
                // ">", an equal rounded area at a later angle replaces the earlier one.
                double currentMinimum = sprinkler.Coverage;
                unevaluatedMinimumAngle = 0;
                validMinimumAngle = 0;
                for (int i = 0; i < 360; i++)
                {
                    var modifiedBoundingBox = SprinklerCoverage.BoundingBox.GetOrientedBoundingBox(notCovered, sprinkler.Position, i);
                    if (modifiedBoundingBox.Area < minimumArea)
                    {
                        minimumArea = modifiedBoundingBox.Area;
                        unevaluatedMinimumAngle = i;
                    }
                    if (IsBoundingBoxValid(modifiedBoundingBox, sprinkler, currentMinimum))
                    {
                        minimumFound = true;
                        currentMinimum = modifiedBoundingBox.Area;
                        validMinimumAngle = i;
                    }
                }
                return minimumFound;
            }
            catch (Exception ex) { throw ex; }
        }

        /// <summary>
        /// IF false this means 1. Area to wide in respect to given spacing 2. height to wide in respect to given spacing
        /// 3. current AC Area smaller than any tested small area
        /// </summary>
        private bool IsBoundingBoxValid(Polyline modifiedBoundingBox, PendentSprinkler sprinkler, double minimumValidArea)
        {

            LineSegment3d horizontalSegment = modifiedBoundingBox.GetLineSegmentAt(0);
            LineSegment3d verticalSegment = modifiedBoundingBox.GetLineSegmentAt(1);
            double minSegment;
            double maxSegment;

            if (horizontalSegment.Length < verticalSegment.Length)
            {
                minSegment = horizontalSegment.Length;
                maxSegment = verticalSegment.Length;
            }
            else
            {
                minSegment = verticalSegment.Length;
                maxSegment = horizontalSegment.Length;
            }
            minSegment = Math.Round(minSegment);
            maxSegment = Math.Round(maxSegment);
            if(modifiedBoundingBox.Area > sprinkler.Coverage)
            {
                return false;
            }
            if(minSegment > sprinkler.Spacing || maxSegment > sprinkler.Spacing)
            {
                return false;
            }
            if(Math.Round(modifiedBoundingBox.Area) > minimumValidArea)
            { 
                return false;
            }
            return true;
        }


        /// <summary>
        /// Zooms to the wall outline before tracing, because the trace runs in the editor's current
        /// view. The second argument turns island detection off. The bisector lines are erased in
        /// finally, whether or not a boundary was found.
        /// </summary>
        private Polyline TraceBoundary(PendentSprinkler sprinkler, ObjectIdCollection bisectorLines)
        {
            try
            {
                Zoom.ZoomExtents(sprinkler.WallPolyline);
                var traceBoundary = _doc.Editor.TraceBoundary(sprinkler.Position, false);
                if (traceBoundary.Count == 1)
                {
                    return traceBoundary[0] as Polyline;
                }
                return null;
            }
            finally
            {
                ObjectsUtils.RemoveObject(_doc.Database, bisectorLines);
            }
            
            
        }

        /// <summary>
        /// Builds a finite segment of the perpendicular bisector between the sprinkler and one
        /// neighbour, clipped to the walls.
        /// </summary>
        private Line CreatePerPendicularBisector(BlockReference neighbour, PendentSprinkler pendentSprinkler)
        {
            var line = new Line(pendentSprinkler.Position, neighbour.Position);
            var distance = pendentSprinkler.Spacing;
            // The chord's direction is normalised and then rotated 90° about the line normal to
            // become perpendicular. The spacing/2 scale has no effect, because only the normal is
            // used below. For example, sprinkler (0,0) and neighbour (4000,0) give an Xline at x =
            // 2000, running along Y.
            var directionalVector = line.GetFirstDerivative(line.GetPointAtDist(line.Length / 2)).GetNormal() * distance / 2;
            directionalVector = directionalVector.TransformBy(Matrix3d.Rotation(Math.PI / 2, line.Normal, Point3d.Origin));
            var perpendicularBisector = new Xline();
            perpendicularBisector.Layer = pendentSprinkler.WallPolyline.Layer;
            perpendicularBisector.BasePoint = line.GetPointAtDist(line.Length / 2);
            perpendicularBisector.UnitDir = directionalVector.GetNormal();
            Point3dCollection collection = new Point3dCollection();
            // The Xline takes the wall layer and is cut against the wall polyline. The first two
            // intersection points become the segment; with fewer than two, the indexer throws.
            perpendicularBisector.IntersectWith(pendentSprinkler.WallPolyline, Intersect.OnBothOperands, collection, IntPtr.Zero, IntPtr.Zero);
            return new Line(collection[0], collection[1]);
        }

    }
}
