/*
 * Splits each soffit structure's region into separate soffits by walking along its boundary lines
 * and shooting from points on each line across to a facing boundary, then builds the structure's
 * meshes from the result. GetResult runs CreateSoffits twice per structure. The first pass uses
 * lines parallel to the base line and the second uses lines perpendicular to it. CreateSoffits
 * steps along each line by calling ShootPointAndFindNextPointToShoot, which returns one soffit and
 * the point where the next shot starts. Each soffit is a quadrilateral between two primary bounds,
 * and CanCreateSoffit gives it an applicability pair from the wall polyline, the base line and a
 * sprinkler coverage area built from InputData.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Gile.AutoCAD.R20.Geometry;
using NSVLibUtils;
using PelnoFen;
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using PelnoFen.Enums;

namespace Design_Assistant
{
   
    public class AdvancedSoffitStuctureCreator
    {
        Document _doc;
        Database _db;
        /// <summary>
        /// The wall outline. It is passed to every Soffit created and is used to decide whether a
        /// bound or the base line lies on the wall.
        /// </summary>
        Polyline _wallPolyline;
        public List<SoffitStructure> Result { get; set; }

        /// <summary>
        /// Reads the active document when the object is built, and every soffit created later uses
        /// that document.
        /// </summary>
        public AdvancedSoffitStuctureCreator(Polyline wallPolyline)
        {
            _doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            _db = _doc.Database;

            _wallPolyline = wallPolyline;
        }
        /// <summary>
        /// Fills the given structures and returns them in order in a new list; each structure
        /// object is changed in place, not copied. The whole baseLine tuple goes to MeshCreator,
        /// while only its Line is used for shooting.
        /// </summary>
        public List<SoffitStructure> GetResult(List<SoffitStructure> basicSoffitStructures, (Line baseLine,bool isWindow,  Region region) baseLine, double rotation)
        {
            List<SoffitStructure> soffitStructures = new List<SoffitStructure>();
            foreach(var soffitStructure in basicSoffitStructures)
            {
                // Resets the structure's list so repeated calls do not pile up soffits. Only
                // applicable soffits are added back below, while the local soffits list keeps all
                // of them.
                soffitStructure.Soffits = new List<Soffit>();
                var soffits = new List<Soffit>();

                try
                {
                    // Orthogonal soffits are shot from lines parallel to the base line and angled
                    // ones from lines perpendicular to it. Both sets are gathered into one list.
                    var soffitsOfSuccessfullTypeA = CreateSoffits( baseLine.baseLine, soffitStructure, ObstructionType.OrthogonalNeighbourDependentSoffit, rotation);
                    soffits.AddRange(soffitsOfSuccessfullTypeA);

                    var soffitsOfSuccessfullTypeC = CreateSoffits(baseLine.baseLine, soffitStructure, ObstructionType.AngledNeighbourDependentSoffit, rotation);
                    soffits.AddRange(soffitsOfSuccessfullTypeC);

                    foreach (var soffit in soffits)
                    {
                        if (soffit.IsApplicable)
                        {
                            soffitStructure.Soffits.Add(soffit);
                        }
                    }
                }
                catch (Exception ex)
                {
                    // A failure in either pass is only shown to the user. The loop still builds
                    // meshes for this structure from the soffits gathered before the exception.
                    MessageBox.Show(ex.Message);
                }

                // MeshCreator receives the full local list, including soffits whose IsApplicable
                // is false, not just those stored on the structure.
                var meshCreator = new MeshCreator(soffitStructure, soffits, baseLine);

                soffitStructure.TotalMesh = meshCreator.TotalMesh;
                soffitStructure.TrueMesh = meshCreator.TrueMesh;
                soffitStructure.FalseMesh = meshCreator.FalseMesh;
                soffitStructure.CorneredWall = meshCreator.CorneredWall;
                soffitStructure.CorneredSoffit = meshCreator.CorneredSoffit;
                soffitStructure.Isolated = meshCreator.Isolated;
                soffitStructure.BaseMesh = meshCreator.Basemesh;
                soffitStructure.OrthogonalNeighbourDependent = meshCreator.OrthogonalNeighbourDependent;

                soffitStructures.Add(soffitStructure);


            }
            return soffitStructures;
        }

        /// <summary>
        /// Returns the soffits for one obstruction type. Each candidate line is walked from its
        /// StartPoint: every shot yields a soffit and a next point, and the walk ends once the next
        /// point equals the line's EndPoint. A clone of the structure region tracks the area still
        /// uncovered, and once that area is zero the remaining lines are skipped.
        /// </summary>
        private List<Soffit> CreateSoffits(Line baseLine, SoffitStructure soffitStructure, ObstructionType soffitType, double rotation)
        {
            var structureRegion = soffitStructure.Region;
            using (var structureRegionCloned = structureRegion.Clone() as Region)
            {
                var lineCollection = new List<Line>();

                try
                {
                    // AbsoluteSoffit is grouped with the orthogonal type and also uses parallel
                    // lines; every other type uses perpendicular lines. Both finders throw
                    // ArgumentOutOfRangeException when no line matches, and that exception is
                    // rethrown.
                    if (soffitType == ObstructionType.OrthogonalNeighbourDependentSoffit || soffitType == ObstructionType.AbsoluteSoffit)
                    {
                        lineCollection = FindParallelLinesAccordingToBaseLine(baseLine, soffitStructure);
                    }
                    else
                    {
                        lineCollection = FindPerpendicularLinesAccordingToBaseLine(baseLine, soffitStructure);
                    }
                }
                catch (Exception ex)
                {

                    throw ex;
                }

                var soffits = new List<Soffit>();
                foreach (var line in lineCollection)
                {
                    var pointToShoot = line.StartPoint;
                    Vector3d referenceDirection;
                    try
                    {
                        // The direction is tested against the original region rather than the
                        // shrinking clone, so the side chosen does not depend on soffits already
                        // cut out.
                        referenceDirection = GetDirectionToShootPoint(line, structureRegion); // refDir automatically determined with check if the region has include the potential point to shoot + correct offset
                    }
                    catch (Exception ex)
                    {

                        throw ex;
                    }

                    // Each pass moves pointToShoot forward along the line, and a simple soffit
                    // returns the line's EndPoint directly, which ends the loop. Example: on a
                    // line from (0,0) to (10,0) where a blocking boundary projects at x=4, the
                    // first shot gives a soffit up to (4,0) and the next shot starts there.
                    do
                    {


                        try
                        {



                            var nextPointAndNewlyCreatedSoffit = ShootPointAndFindNextPointToShoot(
                            pointToShoot,
                            lineCollection,
                            referenceDirection,
                            line,
                            soffitType,
                            soffitStructure,
                            baseLine,
                            rotation);

                            if (nextPointAndNewlyCreatedSoffit.newSoffit is not null && nextPointAndNewlyCreatedSoffit.newSoffit.Area != 0)
                            {
                                // The first soffit is kept without a duplicate check. Its region
                                // is subtracted from the clone so the clone's area shows what is
                                // still uncovered.
                                if (soffits.Count == 0)
                                {
                                    soffits.Add(nextPointAndNewlyCreatedSoffit.newSoffit);
                                    var newStructureRegion = nextPointAndNewlyCreatedSoffit.newSoffit.Region.Clone() as Region;
                                    structureRegionCloned.BooleanOperation(BooleanOperationType.BoolSubtract, newStructureRegion);
                                    newStructureRegion.Dispose();
                                }
                                else // if the soffit has been created once, it won't created again.
                                {
                                    //check if there is a soffit equal to newly created one
                                    bool soffitCreated = false;
                                    // A soffit that Equals one already kept is neither added nor
                                    // subtracted again, so the clone loses each soffit's area only
                                    // once.
                                    foreach (var soffit in soffits)
                                    {
                                        if (nextPointAndNewlyCreatedSoffit.newSoffit.Equals(soffit))
                                        {
                                            soffitCreated = true;
                                            break;
                                        }
                                    }

                                    if (!soffitCreated)
                                    {
                                        soffits.Add(nextPointAndNewlyCreatedSoffit.newSoffit);
                                        var newStructureRegion = nextPointAndNewlyCreatedSoffit.newSoffit.Region.Clone() as Region;
                                        structureRegionCloned.BooleanOperation(BooleanOperationType.BoolSubtract, newStructureRegion);
                                        newStructureRegion.Dispose();
                                    }
                                }



                            }
                            else
                            {
                                // A null or zero-area soffit becomes an exception. The matching
                                // catch below rethrows it unchanged, so the walk never advances
                                // past it.
                                if (nextPointAndNewlyCreatedSoffit.newSoffit is null)
                                {
                                    throw new NullReferenceException("newly created soffit is null");
                                }
                                if (nextPointAndNewlyCreatedSoffit.newSoffit.Area == 0)
                                {
                                    throw new ArgumentOutOfRangeException("newly created soffit does not have area");
                                }
                            }
                            // Only reached after a valid soffit. The loop condition compares this
                            // point with the line's EndPoint.
                            pointToShoot = nextPointAndNewlyCreatedSoffit.nextPoint;
                        }
                        catch (NullReferenceException ex)
                        {

                            throw ex;
                        }
                        catch (ArgumentNullException ex)
                        {

                            throw ex;
                        }
                        catch (ArgumentOutOfRangeException ex)
                        {

                            throw ex;
                        }
                        catch (Exception ex)
                        {

                            // Exception types other than the three above are wrapped in a plain
                            // Exception that keeps only the message.
                            throw new Exception($"Error : not identified exception = {ex.Message} ");
                        }






                    } while (pointToShoot != line.EndPoint);

                    // Once the kept soffits cover the whole structure region, no further lines are
                    // walked.
                    if (structureRegionCloned.Area == 0)
                    {
                        break;
                    }
                }



                return soffits;


            }

        }


        /// <summary>
        /// Builds one soffit starting at pointToShoot on lineToSplit and returns it with the point
        /// where the next shot begins. The target is the boundary found in referenceDirection. If
        /// the soffit can run to the end of lineToSplit without crossing another boundary it does
        /// so; otherwise the nearest boundary inside the search area cuts it short.
        /// </summary>
        private (Point3d nextPoint, Soffit newSoffit) ShootPointAndFindNextPointToShoot(Point3d pointToShoot,
            List<Line> potentialBoundaries,
            Vector3d referenceDirection,
            Line lineToSplit,
            ObstructionType soffitType,
            SoffitStructure soffitStructure,
            Line baseLine,
            double rotation)
        {
            Soffit newSoffit = new Soffit();

            Line targetLine = null;
            try
            {
                targetLine = FindTargetLine.Result(pointToShoot, potentialBoundaries, referenceDirection, lineToSplit);
            }
            catch (NullReferenceException ex)
            {

                throw ex;
            }
            // Projection of the shoot point onto the target line, extended if needed. It starts
            // the second primary bound, opposite pointToShoot.
            var targetlineShootedCentroid = targetLine.GetClosestPointTo(pointToShoot, true);

            //Check if the soffit is simple, in this case, next point will be the end point of the soffit (end point of line)
            if (IsSoffitSimple(targetLine, lineToSplit, out Point3d reflectedEndPoint, potentialBoundaries))
            {


                // Simple case: the first bound runs to the end of lineToSplit and the second runs
                // to that end's projection on the target. This soffit finishes the line, and
                // EndPoint is returned as the next point.
                var pri1 = new Line(pointToShoot, lineToSplit.EndPoint);

                var pri2 = new Line(targetlineShootedCentroid, reflectedEndPoint);

                var applicability = CanCreateSoffit(pri1, pri2, soffitStructure, baseLine, rotation);
                newSoffit = new Soffit(pri1, pri2, soffitType, _doc, applicability, _wallPolyline);
                return new(lineToSplit.EndPoint, newSoffit);
            }



            Polyline newSearchArea = null;
            try
            {
                // The search area is built from the target line, the line being split and the
                // shoot point. Only boundaries inside it can shorten the soffit.
                newSearchArea = CreateSearchArea.Result(targetLine, lineToSplit, pointToShoot, _doc);
            }
            catch (NullReferenceException ex)
            {

                throw ex;
            }


            List<Line> potentialTargetLines = new List<Line>();
            foreach (var potentialBoundary in potentialBoundaries)
            {
                // The line being split and the target form the soffit's own sides, so they are
                // never candidates.
                if (potentialBoundary != lineToSplit && potentialBoundary != targetLine)
                {
                    bool isLineInside = Check.IsLineInside(potentialBoundary, newSearchArea);
                    if (isLineInside)
                    {
                        potentialTargetLines.Add(potentialBoundary);
                    }
                }

            }

            // Well.. if there is no any lines found, then we must treat as absolute boundary

            try
            {
                // With no candidate inside the search area, the soffit is built directly against
                // the target line.
                if (potentialTargetLines.Count == 0)
                {
                    Point3d nextPoint;
                    newSoffit = CreateSoffitFromTargetLine(targetlineShootedCentroid, targetLine, pointToShoot, lineToSplit, out nextPoint, soffitType, soffitStructure, baseLine, rotation);

                    return new(nextPoint, newSoffit);

                }
            }
            catch (ArgumentNullException ex)
            {

                throw ex;
            }
            //No need to split a soffit if there is only 1 boundary

            Point3d lastInteractivePoint = Point3d.Origin;
            // Tracks the candidate whose cut on lineToSplit lies nearest pointToShoot. Because
            // minimumLength starts at double.MaxValue, the first unobstructed candidate is always
            // taken.
            Line lastEditableAlternativeBound = null;
            var minimumLength = double.MaxValue;
            foreach (var bound in potentialTargetLines)
            {
                Point3d newReflectionPoint = Point3d.Origin;


                // Picks the candidate's reflection point. If the whole line is inside the area, it
                // is the endpoint nearer the shoot point; otherwise it is whichever single
                // endpoint is inside. A line with neither endpoint inside, or with both inside
                // without being completely inside, raises ArgumentOutOfRangeException.
                if (Check.IsLineCompletelyInside(bound, newSearchArea))
                {
                    if (pointToShoot.DistanceTo(bound.StartPoint) < pointToShoot.DistanceTo(bound.EndPoint))
                    {
                        newReflectionPoint = bound.StartPoint;
                    }
                    else
                    {
                        newReflectionPoint = bound.EndPoint;
                    }
                }
                else if (!Check.IsPointInside(newSearchArea, bound.EndPoint) && Check.IsPointInside(newSearchArea, bound.StartPoint))
                {

                    newReflectionPoint = bound.StartPoint;

                }
                else if (!Check.IsPointInside(newSearchArea, bound.StartPoint) && Check.IsPointInside(newSearchArea, bound.EndPoint))
                {
                    newReflectionPoint = bound.EndPoint;
                }
                else
                {
                    throw new ArgumentOutOfRangeException("error in finding which side of line is in search area");
                }


                // Projects the reflection point onto lineToSplit, extended, to find where the
                // soffit would be cut.
                Point3d interactionPoint = lineToSplit.GetClosestPointTo(newReflectionPoint, true); //if soffit is stragiht, then this is the target line shoot point. otherwise, its the reoriented soffit shoot point



                // A projection that falls beyond the ends of lineToSplit is raised as an
                // exception.
                if (!Check.IsPointOnLine(interactionPoint, lineToSplit)) // re oriented soffit target line shoot point is on the primary line
                {

                    throw new Exception("Error in shoot point");
                }
                else
                {
                    // A cut at the shoot point itself would give a zero-length bound, so that
                    // candidate is passed over.
                    if (interactionPoint.Equals(pointToShoot))
                    {

                    }
                    else
                    {
                        // Tests the segment from the cut to the reflection point against every
                        // other boundary, including the target line. Any intersection sets
                        // isPointWitoutObstacle and skips the candidate.
                        using (var tester = new Line(interactionPoint, newReflectionPoint))
                        {
                            var isPointWitoutObstacle = false;
                            foreach (var pbount in potentialBoundaries)
                            {
                                if (pbount != bound && pbount != lineToSplit)
                                {
                                    Point3dCollection intersectionPoints = new();
                                    tester.IntersectWith(pbount, Intersect.OnBothOperands, intersectionPoints, IntPtr.Zero, IntPtr.Zero);

                                    if (intersectionPoints.Count > 0)
                                    {

                                        isPointWitoutObstacle = true;
                                        break;
                                    }
                                }


                            }

                            if (isPointWitoutObstacle) continue;

                            // Keeps the nearest cut. Example: cuts at distances 3 and 6 from the
                            // shoot point leave the one at 3.
                            if (interactionPoint.DistanceTo(pointToShoot) < minimumLength)
                            {


                                lastInteractivePoint = interactionPoint;
                                minimumLength = interactionPoint.DistanceTo(pointToShoot);
                                lastEditableAlternativeBound = bound;
                            }

                        }

                    }




                }



            }

            try
            {
                // If every candidate was skipped, the code falls back to the target line. Here an
                // ArgumentNullException is wrapped in a plain Exception, unlike the rethrow above.
                if (lastEditableAlternativeBound == null)
                {
                    Point3d nextPoint;
                    newSoffit = CreateSoffitFromTargetLine(targetlineShootedCentroid, targetLine, pointToShoot, lineToSplit, out nextPoint, soffitType, soffitStructure, baseLine, rotation);

                    return new(nextPoint, newSoffit);
                }
            }
            catch (ArgumentNullException ex)
            {

                throw new Exception(ex.Message);
            }



            //Re-orientate the soffit


            var pri3 = new Line(pointToShoot, lastInteractivePoint);

            // Re-oriented soffit: the first bound stops at the chosen cut, and the second runs
            // from the shoot point's projection on the target to the cut's projection. The cut
            // becomes the next shoot point.
            var rotatedPoint = targetLine.GetClosestPointTo(lastInteractivePoint, true);
            var pri4 = new Line(targetlineShootedCentroid, rotatedPoint);

            var applicability1 = CanCreateSoffit(pri3, pri4, soffitStructure, baseLine, rotation);
            var newSoffit1 = new Soffit(pri3, pri4, soffitType, _doc, applicability1, _wallPolyline);
            return new(lastInteractivePoint, newSoffit1);


        }



        /// <summary>
        /// Returns the applicability pair given to each new Soffit. The first quadrilateral built
        /// here is used only for its centroid. The coverage area is built from InputData, then
        /// placed at the base line's middle and turned by rotation before any check runs.
        /// </summary>
        private (bool, bool) CanCreateSoffit(Line primaryBound1, Line primaryBound2, SoffitStructure soffitStructure, Line baseLine, double rotation)
        {
            // Primitive method to analyze whether created soffit needs to be thicken or not

            Polyline searchbox = new Polyline();// determination of search box
            // The vertices go bound1 start, bound2 start, bound2 end, bound1 end, so the two
            // bounds are opposite sides; its centroid is the target of the water-stream test.
            searchbox.AddVertexAt(0, primaryBound1.StartPoint.Convert2d(), 0, 0, 0);
            searchbox.AddVertexAt(1, primaryBound2.StartPoint.Convert2d(), 0, 0, 0);
            searchbox.AddVertexAt(2, primaryBound2.EndPoint.Convert2d(), 0, 0, 0);
            searchbox.AddVertexAt(3, primaryBound1.EndPoint.Convert2d(), 0, 0, 0);
            searchbox.Closed = true;

            var searchRegion = searchbox.ToRegion();

            var soffitCentroid = searchRegion.Centroid();


            searchbox.Dispose();
            searchRegion.Dispose();

            PotentialCoverageArea.PCA pca = new(
                InputData.Unit, InputData.SprinklerType, InputData.SprinklerOrientation, InputData.PendentSpacing, InputData.SidewallSpacing, InputData.PendentCoverage, InputData.SidewallCoverage);

            // Steps one unit from the sprinkler position toward the bound's middle and checks that
            // point against the coverage region. These local functions read pca only when called,
            // after Position and Rotation are set.
            bool IsBoundaryBehindSprinkler(Line bound)
            {
                var boundMiddlePoint = bound.GetPointAtDist(bound.Length / 2);
                var vectorToIt = pca.Position.GetVectorTo(boundMiddlePoint);
                var normalVectorToIt = vectorToIt.GetNormal();
                var sprinklerWaterConnectionPoint = pca.Position.Add(normalVectorToIt);
                return Check.IsPointInside(pca.Region, sprinklerWaterConnectionPoint);
            }

            // A bound counts as on the wall only when both ends and its middle lie on the wall
            // polyline. The midpoint test rejects a chord whose ends touch the wall but whose
            // middle does not.
            bool IsBoundaryOnWallPolyLine(Line bound)
            {
                var boundMiddlePoint = bound.GetPointAtDist(bound.Length / 2);


                if (Check.IsPointOnPolyline(_wallPolyline, bound.StartPoint) && Check.IsPointOnPolyline(_wallPolyline, bound.EndPoint))
                {
                    if (Check.IsPointOnPolyline(_wallPolyline, boundMiddlePoint))
                    {
                        return true;
                    }
                    else
                    {
                        return false;
                    }
                }
                else
                {
                    return false;
                }
            }

            bool IsBoundaryOnBaseLine(Line bound)
            {
                // A base line whose middle is not on the wall polyline is treated as a window, and
                // no bound counts as lying on such a base line.
                var isWindow = !Check.IsPointOnPolyline(_wallPolyline, baseLine.GetPointAtDist(baseLine.Length / 2));
                if (!isWindow && Check.IsPointOnLine(bound.StartPoint, baseLine) && Check.IsPointOnLine(bound.EndPoint, baseLine))
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }


            // The same one-unit probe as above, aimed at the soffit's centroid instead of a bound.
            bool DoesWaterStreamReachSoffit()
            {
                var vectorToIt = pca.Position.GetVectorTo(soffitCentroid);
                var normalVectorToIt = vectorToIt.GetNormal();
                var sprinklerWaterConnectionPoint = pca.Position.Add(normalVectorToIt);
                return Check.IsPointInside(pca.Region, sprinklerWaterConnectionPoint);

            }


            // True when a primary bound lies on the structure's wall polyline and is nearer the
            // sprinkler than the opposite bound. If the first bound's midpoint is on the wall, the
            // second is not examined.
            bool IsWallBoundaryBlockingWaterStream()
            {
                var primaryBound1MidPoint = primaryBound1.GetPointAtDist(primaryBound1.Length / 2);
                var primaryBound2MidPoint = primaryBound2.GetPointAtDist(primaryBound2.Length / 2);

                if (Check.IsPointOnPolyline(soffitStructure.WallPolyline, primaryBound1MidPoint))
                {
                    if (primaryBound1MidPoint.DistanceTo(pca.Position) < primaryBound2MidPoint.DistanceTo(pca.Position))
                    {
                        return true;
                    }
                }
                else if (Check.IsPointOnPolyline(soffitStructure.WallPolyline, primaryBound2MidPoint))
                {
                    if (primaryBound2MidPoint.DistanceTo(pca.Position) < primaryBound1MidPoint.DistanceTo(pca.Position))
                    {
                        return true;
                    }
                }
                return false;
            }




            // Set before any local function is called, since they all read pca.Position. The base
            // line's middle is the sprinkler position.
            pca.Position = baseLine.GetPointAtDist(baseLine.Length / 2);
            pca.Rotation = rotation;

            // The other two sides of the quadrilateral, joining the bounds' starts and their ends.
            // They are tested against the base line and disposed in the finally block.
            var remainingBound1 = new Line(primaryBound1.StartPoint, primaryBound2.StartPoint);
            var remainingBound2 = new Line(primaryBound1.EndPoint, primaryBound2.EndPoint);



            // These are the caller's lines, so they keep this line weight after the call.
            primaryBound1.LineWeight = LineWeight.LineWeight090;
            primaryBound2.LineWeight = LineWeight.LineWeight090;

            bool std = false;
            bool isThick = true;

            try
            {
                /*
                 * (true, true) -> soffit is gonna be thick.
                 * (false, false) -> soffit will not be thicked.
                 * (true, false) -> returns base position and base orientation.
                 */




                if (InputData.SprinklerOrientation == SprinklerOrientation.Standard) // If sprinkler type is pendent
                {
                    // just return base position of and face line parallel to sprinkler
                    if (IsBoundaryOnWallPolyLine(primaryBound1) && IsBoundaryOnWallPolyLine(primaryBound2))
                    {
                        // Standard orientation: a soffit walled on both primary sides gets (false,
                        // false), and any other gets (true, false); the water-stream checks are
                        // not used.
                        return (false, false);
                    }
                    else
                    {
                        return (true, false);
                    }
                }
                else
                { // there is no issue, just calculate water streams etc etx

                    // Other orientations test rules in order, and the first match wins: both
                    // bounds on the wall, then a primary bound on a non-window base line (thick),
                    // then a remaining side on it, then the water-stream tests.
                    if (IsBoundaryOnWallPolyLine(primaryBound1) && IsBoundaryOnWallPolyLine(primaryBound2))
                    {
                        return (false, false);
                    }
                    //belonggign to complex
                    else if (IsBoundaryOnBaseLine(primaryBound1) || IsBoundaryOnBaseLine(primaryBound2))
                    {
                        return (true, true);
                    }
                    else if (IsBoundaryOnBaseLine(remainingBound1) || IsBoundaryOnBaseLine(remainingBound2))
                    {
                        return (false, false);
                    }
                    else if (IsBoundaryBehindSprinkler(primaryBound1) && IsBoundaryBehindSprinkler(primaryBound2))
                    {
                        // Only when both bounds are behind the sprinkler, the stream reaches the
                        // centroid and no wall bound is nearer the sprinkler does this return
                        // (isThick, std). That is (true, false) as those locals are set.
                        if (DoesWaterStreamReachSoffit())
                        {
                            if (!IsWallBoundaryBlockingWaterStream())
                            {
                                return (isThick, std);
                            }
                        }
                    }

                    return (false, false);



                }
            }
            finally
            {
                // Runs on every return path and releases the two helper lines and the coverage
                // area.
                remainingBound1.Dispose();
                remainingBound2.Dispose();
                pca.Dispose();
            }

        }

        /// <summary>
        /// Projects the end of lineToSplit onto the extended target line; reflectedEndPoint is set
        /// even when the result is false. The soffit is simple when that projection lies on the
        /// target segment and the segment from the end to the projection crosses no other boundary
        /// except at that boundary's own endpoints. Only the first intersection point with each
        /// boundary is checked.
        /// </summary>
        private bool IsSoffitSimple(Line targetline, Line lineToSplit, out Point3d reflectedEndPoint, List<Line> potentialBoundaries)
        {
            reflectedEndPoint = targetline.GetClosestPointTo(lineToSplit.EndPoint, true);
            if (Check.IsPointOnLine(reflectedEndPoint, targetline))
            {



                var checker = new Line(lineToSplit.EndPoint, reflectedEndPoint);


                try
                {
                    foreach (var line in potentialBoundaries)
                    {
                        if (line != targetline && line != lineToSplit)
                        {
                            Point3dCollection intersectionPoints = new Point3dCollection();
                            checker.IntersectWith(line, Intersect.OnBothOperands, intersectionPoints, IntPtr.Zero, IntPtr.Zero);
                            if (intersectionPoints.Count > 0)
                            {

                                if (!intersectionPoints[0].Equals(line.StartPoint))
                                {
                                    if (!intersectionPoints[0].Equals(line.EndPoint))
                                    {
                                        return false;
                                    }
                                }
                            }
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Any failure during the intersection loop is wrapped with its message, and
                    // the checker line is disposed either way.
                    throw new Exception($"exception in soffit is simple {ex.Message}");
                }
                finally
                {
                    checker.Dispose();
                }




                return true;
            }
            else
            {
                return false;
            }

        }

        /// <summary>
        /// The second bound runs along the target line from reflectedPointToShoot to the target
        /// endpoint lying in the direction lineToSplit runs from pointToShoot. The first bound ends
        /// at that endpoint's projection on lineToSplit, which is also returned as nextPoint.
        /// Example: shooting from (0,0) on a line to (10,0), with the target from (0,5) to (6,5),
        /// picks (6,5) and gives next point (6,0).
        /// </summary>
        private Soffit CreateSoffitFromTargetLine(Point3d reflectedPointToShoot, Line targetLine, Point3d pointToShoot, Line lineToSplit, out Point3d nextPoint, ObstructionType soffitType, SoffitStructure soffitStructure, Line baseLine, double rotation)
        {
            var lineToShootReflectedPointDirection = pointToShoot.GetVectorTo(lineToSplit.EndPoint).GetNormal();
            var targetLineDirectionCheck = new Line();
            targetLineDirectionCheck.StartPoint = reflectedPointToShoot;
            if (targetLine.EndPoint.GetVectorTo(targetLine.StartPoint).GetNormal() == lineToShootReflectedPointDirection)
            {
                targetLineDirectionCheck.EndPoint = targetLine.StartPoint;
            }
            else if (targetLine.StartPoint.GetVectorTo(targetLine.EndPoint).GetNormal() == lineToShootReflectedPointDirection)
            {
                targetLineDirectionCheck.EndPoint = targetLine.EndPoint;
            }
            else
            {
                // If neither direction of the target matches, an ArgumentNullException is thrown;
                // both callers catch that type.
                throw new ArgumentNullException("Could not create soffit from target line");
            }


            var pri3 = new Line();
            pri3.StartPoint = pointToShoot;
            pri3.EndPoint = lineToSplit.GetClosestPointTo(targetLineDirectionCheck.EndPoint, true);


            var applicability1 = CanCreateSoffit(pri3, targetLineDirectionCheck, soffitStructure, baseLine, rotation);
            var newSoffit1 = new Soffit(pri3, targetLineDirectionCheck, soffitType, _doc, applicability1, _wallPolyline);
            nextPoint = pri3.EndPoint;
            return newSoffit1;
        }

        /// <summary>
        /// Returns a perpendicular of the line whose side lies inside the region. A probe point,
        /// offset from the line's middle by a hundredth of the perpendicular vector, is tested
        /// first for the start-to-end direction and then for the reversed one. If neither probe is
        /// inside, InvalidDataException is thrown.
        /// </summary>
        private Vector3d GetDirectionToShootPoint(Line line, Region region)
        {

            var waterCoverage = 100;

            var middlePoint = line.GetPointAtDist(line.Length / 2); ;

            Point3d potentialPoint;
            Vector3d normalVector;
            Vector3d perpendicularVector;
            var startPoint = line.StartPoint;
            var vector = startPoint.GetVectorTo(line.EndPoint);
            normalVector = vector.GetNormal();

            perpendicularVector = normalVector.GetPerpendicularVector();
            potentialPoint = middlePoint.Add(perpendicularVector / waterCoverage);
            if (Check.IsPointInside(region, potentialPoint))
            {
                return perpendicularVector;
            }

            startPoint = line.EndPoint;
            vector = startPoint.GetVectorTo(line.StartPoint);
            perpendicularVector = vector.GetNormal().GetPerpendicularVector();
            potentialPoint = middlePoint.Add(perpendicularVector / waterCoverage);
            if (Check.IsPointInside(region, potentialPoint))
            {
                return perpendicularVector;
            }

            throw new InvalidDataException("could not get direction to shoot point and retrive next point");
        }

        /// <summary>
        /// Collects lines perpendicular to the base line, face lines before wall lines, each group
        /// in its original order. An empty result throws ArgumentOutOfRangeException.
        /// </summary>
        private List<Line> FindPerpendicularLinesAccordingToBaseLine(Line baseLine, SoffitStructure soffitStructure)
        {
            List<Line> result = new List<Line>();

            List<Line> FindPerpendicularList(List<Line> lineCollection)
            {
                List<Line> result1 = new List<Line>();

                foreach (var line in lineCollection)
                {
                    if (Check.IsPerpendicular(baseLine, line))
                    {
                        result.Add(line);
                    }
                }

                return result1;
            }

            var faceLines = FindPerpendicularList(soffitStructure.FaceLines);
            result.AddRange(faceLines);
            var wallLines = FindPerpendicularList(soffitStructure.WallLines);
            result.AddRange(wallLines);

            if (result.Count == 0)
            {
                throw new ArgumentOutOfRangeException("No line perpendicular to base line found. cant create soffit objects");
            }

            return result;
        }

        /// <summary>
        /// Works like the perpendicular finder but keeps lines parallel to the base line; these are
        /// the lines walked for orthogonal and absolute soffits.
        /// </summary>
        private List<Line> FindParallelLinesAccordingToBaseLine(Line baseLine, SoffitStructure soffitStructure)
        {
            List<Line> result = new List<Line>();

            List<Line> FindParalleList(List<Line> lineCollection)
            {
                List<Line> result1 = new List<Line>();

                foreach (var line in lineCollection)
                {
                    if (Check.IsParallel(baseLine, line))
                    {
                        result.Add(line);
                    }
                }

                return result1;
            }

            var faceLines = FindParalleList(soffitStructure.FaceLines);
            result.AddRange(faceLines);
            var wallLines = FindParalleList(soffitStructure.WallLines);
            result.AddRange(wallLines);

            if (result.Count == 0)
            {
                throw new ArgumentOutOfRangeException("No line parallel to base line found. cant create soffit objects");
            }
            return result;
        }
    }
}
