/*
 * Picks the straight segment a sidewall sprinkler is mounted on, either from the room outline or
 * from a soffit outline, and reports whether it is a soffit segment and, if so, that soffit's
 * region. FindBaseline finds the segment from a known insertion point by testing wall segments
 * first and soffit segments second, and throws if none contains the point. SetNewBaseLine has the
 * user pick a polyline, possibly nested in a block, and takes the segment under the pick. It
 * classifies that segment by where its midpoint lies and re-prompts until the segment is
 * classified.
 */
using NSVLibUtils;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using System;
using System.Collections.Generic;
using System.Security.AccessControl;
using PelnoFen.Enums;

namespace Design_Assistant
{
    public class BaseLineSetter
    {
        /// <summary>
        /// Never null after construction; when empty, only wall segments can match.
        /// </summary>
        List<SoffitStructure> _soffitStructures;
        RoomWalls _roomWalls;
        /// <summary>
        /// Captured once in the constructor; every prompt and transaction in SetNewBaseLine goes to
        /// this document.
        /// </summary>
        private Document _doc;

        public BaseLineSetter(RoomWalls roomWalls, List<SoffitStructure> soffitStructures = null)
        {
            _roomWalls = roomWalls;
            // A null argument becomes an empty list, so both methods can loop over soffits without
            // null checks.
            _soffitStructures = soffitStructures == null ? new List<SoffitStructure>() : soffitStructures;
            _doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
        }

        /// <summary>
        /// The returned Line is a new object not added to the database; the flag is true only for a
        /// soffit segment, and the region is null for walls.
        /// </summary>
        public (Line, bool, Region) FindBaseline(Point3d insertionPoint)
        {
            // A pendent hangs from no wall: the point is ignored and the first room segment is
            // always used.
            if (InputData.SprinklerOrientation == SprinklerOrientation.Pendent)
            {
                var ls = _roomWalls.Polyline.GetLineSegmentAt(0);
                return( new Line(ls.StartPoint, ls.EndPoint), false, null);
            }


            // Wall segments are tested before any soffit, so a point on an edge shared by a wall
            // and a soffit resolves to the wall.
            for (int i = 0; i < _roomWalls.Polyline.NumberOfVertices; i++)
            {
                var coords = _roomWalls.Polyline.GetLineSegmentAt(i);
                // The temporary Line is disposed when the using block ends, so a match returns a
                // clone that outlives it.
                using (var l = new Line(coords.StartPoint, coords.EndPoint))
                {
                    if (Check.IsPointOnLine(insertionPoint, l))
                    {
                        return (l.Clone() as Line,false,null);
                    }
                }
            }
            foreach(var s in _soffitStructures)
            {
                // The whole-polyline test skips soffits that cannot contain the point before
                // searching their segments.
                if (Check.IsPointOnPolyline(s.SoffitPolyline, insertionPoint))
                {
                    // A closed polyline has one segment per vertex, including the closing one; an
                    // open one has one fewer, e.g. 4 vertices give segments 0 to 2.
                    for (int i = 0; i < (s.SoffitPolyline.Closed ? s.SoffitPolyline.NumberOfVertices : s.SoffitPolyline.NumberOfVertices - 1); i++)
                    {
                        var coords = s.SoffitPolyline.GetLineSegmentAt(i);
                        using (var l = new Line(coords.StartPoint, coords.EndPoint))
                        {
                         if (Check.IsPointOnLine(insertionPoint, l))
                         {
                            return (l.Clone() as Line, true, s.Region);
                         }
                        }
                        
                    }
                }
            }
            throw new System.Exception("Selected sprinkler on " + insertionPoint.ToString() + " was not placed on a defined wall or soffit");
        }

        public (Line line, bool isSoffits, Region? soffitRegion) SetNewBaseLine(SprinklerOrientation orientation)
        {
            (Line line, bool? isSoffits, Region soffitRegion) baseLine= (null, null,null);

            if (orientation == SprinklerOrientation.Pendent)
            {
                var ls = _roomWalls.Polyline.GetLineSegmentAt(0);
                baseLine= (new Line(ls.StartPoint, ls.EndPoint), false,null);
                return (baseLine.line,false,null);

            }
            // A wrong object type or a segment outside both outlines only prints a message and
            // repeats the prompt; a pick that does not return OK throws instead.
            do
            {
                PromptNestedEntityOptions pneo =
             new PromptNestedEntityOptions("\nSelect wall/soffit to install sprinkler on");
                pneo.AllowNone = false;
                // GetNestedEntity lets the user pick inside a block reference; GetContainers is
                // empty when the polyline was picked directly.
                PromptNestedEntityResult pnr = _doc.Editor.GetNestedEntity(pneo);
                if (pnr.Status == PromptStatus.OK)
                {
                    var container = pnr.GetContainers();


                    // Only objects of class AcDbPolyline are accepted; anything else re-prompts.
                    if (pnr.ObjectId.ObjectClass.Name == "AcDbPolyline")
                    {
                        using (Transaction tr = _doc.Database.TransactionManager.StartTransaction())
                        {
                            // The picked point is transformed by the current UCS matrix before
                            // use.
                            var result = pnr.PickedPoint.TransformBy(_doc.Editor.CurrentUserCoordinateSystem);
                            var pl = tr.GetObject(pnr.ObjectId, OpenMode.ForRead) as Polyline;
                            // For a nested pick, the point is moved into the block's own
                            // coordinates with the inverse transform, because the polyline's
                            // geometry is stored there.
                            var resultPointToedit = container.Length == 0 ? pl.GetClosestPointTo(result, false) : pl.GetClosestPointTo(result.TransformBy(pnr.Transform.Inverse()), false);
                            // The integer part of a polyline parameter is the segment index, e.g.
                            // parameter 2.4 lies 40% along segment 2, so the cast gives 2.
                            int numOfpolyVertex = (int)pl.GetParameterAtPoint(resultPointToedit);
                            var ls = pl.GetLineSegmentAt(numOfpolyVertex);
                            
                            Line line = new Line(ls.StartPoint, ls.EndPoint);
                            if (container.Length != 0)
                            {
                                // This moves the segment back out of block coordinates so it can
                                // be compared with the room and soffit outlines.
                                line.TransformBy(pnr.Transform);
                            }
                            // The segment is classified by its midpoint, not by the pick or an
                            // endpoint, because an endpoint may be a corner shared by both
                            // outlines.
                            var midPoint = line.GetPointAtDist(line.Length/2);
                            if (Check.IsPointOnPolyline(_roomWalls.Polyline, midPoint))
                            {
                                baseLine = (line, false,  null);
                                
                            }
                            else if (_soffitStructures.Count == 0)
                            {
                                // This is thrown inside the using block, so the transaction is
                                // disposed without committing.
                                throw new System.Exception("Selected point is not on wall, but the room has not soffit!");
                            }
                            // As in FindBaseline, a wall match wins. Otherwise every soffit is
                            // checked, so when several contain the midpoint, the last one wins.
                            else
                            {
                                foreach (var soffit in _soffitStructures)
                                {
                                    if (Check.IsPointOnPolyline(soffit.SoffitPolyline, midPoint))
                                    {
                                        baseLine = (line, true, soffit.Region);
                                    }
                                }
                            }

                            // Still null means the midpoint matched no outline; the message is
                            // shown and the loop prompts again.
                            if (!baseLine.isSoffits.HasValue)
                            {
                                _doc.Editor.WriteMessage("\nSelected Line is not within current room boundaries");
                            }

                            tr.Commit();
                        }
                    }
                    else
                    {
                        _doc.Editor.WriteMessage("\nSelect a segment of wall or soffit");
                    }
                }
                else
                {
                    throw new System.Exception("did not select any sidewall installation line!");
                }
            }
            while (!baseLine.isSoffits.HasValue);
            // Value is safe here because the loop exits only after isSoffits has been assigned.
            return (baseLine.line, baseLine.isSoffits.Value, baseLine.soffitRegion);
           
        }
    }
}
