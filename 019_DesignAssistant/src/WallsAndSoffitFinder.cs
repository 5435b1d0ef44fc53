/*
 * Finds the closed polyline on the BRAVOTRAWall layer that contains a picked point and builds a
 * WallsAndSoffits model from it. Find opens one transaction and selects the wall polylines. It
 * tests the picked point for containment, plus four probe points offset by GetSidewallTolerance
 * when checking. TryToFindPolylineMatch then selects the layer again and, through that same
 * transaction, returns the first polyline matching the found wall's area, length and vertices.
 * After the commit, the matched polyline becomes the RoomWalls. When requested,
 * GetSoffitsWithinWallPolyline collects soffit polylines inside or crossing it. Wall lookup
 * failures throw, while a failed soffit selection yields null.
 */
using NSVLibUtils;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using PelnoFen.Enums;
using System.Collections.Generic;
using System.Linq;
namespace Design_Assistant
{
    /// <summary>
    /// Finds the closed BRAVOTRAWall polyline that encloses a picked point. It wraps that wall, and
    /// optionally its soffits, in a WallsAndSoffits model.
    /// </summary>
    public class WallsAndSoffitFinder
    {
        /// <summary>
        /// The isChecking flag does two things: it adds probe points around the pick, and it
        /// selects the four-argument WallsAndSoffits constructor.
        /// </summary>
        public static WallsAndSoffits Find(Point3d pickedPoint, bool considerSoffit, bool isChecking = false)
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;
            Database db = doc.Database;
            try
            {
                Polyline traceBoundaryPolyline = null;
                using (Transaction tr = doc.Database.TransactionManager.StartTransaction())
                {
                    // The layer name comes from the enum's ToString, so it matches only if the
                    // drawing layer uses exactly that spelling.
                    TypedValue[] filterList = new TypedValue[]
                    {
                    new TypedValue((int)DxfCode.LayerName, BRAVOTRALayers.BRAVOTRAWall.ToString()),
                    new TypedValue((int)DxfCode.Start, "LWPOLYLINE")
                    };
                    SelectionFilter filter = new SelectionFilter(filterList);

                    PromptSelectionResult psr = ed.SelectAll(filter);
                    // A failed or empty selection prints a command-line message, aborts the
                    // transaction and throws, so the caller never receives a null model.
                    if (psr.Status != PromptStatus.OK)
                    {
                        ed.WriteMessage("No objects selected.\n");
                        tr.Abort();
                        throw new System.Exception("could not detect nsv walls");
                    }

                    ObjectId[] spaceIds = psr.Value.GetObjectIds();
                    // Only closed polylines become candidates, so an open polyline on the wall
                    // layer can never be reported as the enclosing wall.
                    List<Polyline> closedPolys = new List<Polyline>();
                    foreach (ObjectId id in spaceIds)
                    {
                        Polyline poly = tr.GetObject(id, OpenMode.ForRead) as Polyline;
                        if (poly != null && poly.Closed)
                        {
                            closedPolys.Add(poly);
                        }
                    }

                    // The picked point is tested first, so the probe points matter only when it
                    // lies outside every closed wall.
                    Point3dCollection points = new Point3dCollection
                {
                    pickedPoint
                };

                    DBObjectCollection allowedEntitiesPolylines = new DBObjectCollection();

                    int yAxisWall = 1;
                    // The probe step length is 300 in metric units and 12 otherwise, and it starts
                    // along +X.
                    Vector3d toleranceVector = Vector3d.XAxis * GetSidewallTolerance();
                    // The vector turns 90° counterclockwise before each step and the steps
                    // accumulate on pickedPoint. With a step of 300 the added offsets are (0,300),
                    // (-300,300), (-300,0), then (0,0), tracing a square back to the pick. Without
                    // isChecking the loop never runs.
                    while (yAxisWall <= 4 && isChecking)
                    {
                        toleranceVector = toleranceVector.RotateBy(System.Math.PI / 2, Vector3d.ZAxis);
                        pickedPoint += toleranceVector;
                        points.Add(pickedPoint);
                        yAxisWall++;
                    }

                    // Points are tried in order, and for each point the first containing wall in
                    // selection order wins. The loop stops at the first hit, so at most one wall
                    // is added.
                    foreach (Point3d point in points)
                    {
                        Polyline currentWall = closedPolys.FirstOrDefault(wall => Check.IsPointInside(wall, point));
                        if (currentWall != null)
                        {
                            allowedEntitiesPolylines.Add(currentWall);
                            break;
                        }
                    }

                    // No point lies inside any closed wall polyline, so the lookup fails.
                    if (allowedEntitiesPolylines.Count == 0)
                    {
                        tr.Abort();
                        throw new System.Exception("could not detect nsv walls");
                    }

                    if (allowedEntitiesPolylines.Count > 1)
                    {
                        tr.Abort();
                        throw new System.ArgumentException("more than one polyline with layer = nsvwall is within an enclosed area");
                    }

                    // The match is searched through the still-open transaction, which is why the
                    // commit comes only after this loop.
                    foreach (Entity entity in allowedEntitiesPolylines)
                    {
                        Polyline polyline = entity as Polyline;
                        // The enclosing wall is replaced by the BRAVOTRAWall polyline that
                        // TryToFindPolylineMatch returns for it.
                        traceBoundaryPolyline = TryToFindPolylineMatch(polyline, tr);
                    }
                    tr.Commit();
                }

                RoomWalls roomWalls = new RoomWalls(traceBoundaryPolyline);
                List<Polyline> soffitPolylines = null;
                // Without considerSoffit, null is passed on as the soffit list.
                if (considerSoffit)
                {
                    soffitPolylines = GetSoffitsWithinWallPolyline(traceBoundaryPolyline);
                }

                // The checking constructor creates soffits without the cancel check and skips the
                // small-room and ceiling-pocket rules.
                if (isChecking)
                {
                    return new WallsAndSoffits(roomWalls, considerSoffit, true, soffitPolylines);
                }
                else
                {
                    return new WallsAndSoffits(roomWalls, considerSoffit, soffitPolylines);
                }

            }
            catch (System.Exception ex)
            {
                throw ex;
            }
        }

        /// <summary>
        /// Gives the length of each probe step that Find takes around the picked point.
        /// </summary>
        private static double GetSidewallTolerance()
        {
            return InputData.Unit == Unit.Metric ? 300 : 12;
        }

        /// <summary>
        /// Collects BRAVOTRASoffit polylines lying inside or crossing the wall outline. Returns null,
        /// not an empty list, when the selection finds nothing.
        /// </summary>
        private static List<Polyline> GetSoffitsWithinWallPolyline(Polyline nSVWall)
        {
            // The polygon is built from vertices only, so any arc segment of the wall is treated
            // as a straight chord.
            Point3dCollection wallPoints = new Point3dCollection();

            for (int i = 0; i < nSVWall.NumberOfVertices; i++)
            {
                wallPoints.Add(nSVWall.GetPoint3dAt(i));
            }
            SelectionFilter filter = new SelectionFilter(new TypedValue[]
            {
                new TypedValue((int)DxfCode.Start, "LWPOLYLINE"),
                new TypedValue((int)DxfCode.LayerName, BRAVOTRALayers.BRAVOTRASoffit.ToString())
            });

            Document doc = Application.DocumentManager.MdiActiveDocument;
            // The crossing selection takes soffit polylines that lie fully inside the outline or
            // cross it.
            PromptSelectionResult psr = doc.Editor.SelectCrossingPolygon(wallPoints, filter);
            if (psr.Status != PromptStatus.OK)
            {
                return null;
            }

            ObjectIdCollection objectIds = new ObjectIdCollection(psr.Value.GetObjectIds());
            List<Polyline> ploylines = new List<Polyline>();

            using (var tr = doc.Database.TransactionManager.StartOpenCloseTransaction())
            {
                foreach (ObjectId item in objectIds)
                {
                    // The LWPOLYLINE filter means every selected id opens as a Polyline.
                    var pl = tr.GetObject(item, OpenMode.ForRead) as Polyline;
                    ploylines.Add(pl);
                }
                tr.Commit();
            }

            return ploylines;
        }

        /// <summary>
        /// Returns the first BRAVOTRAWall polyline whose area and length agree with the given one to one
        /// decimal. It must also have a vertex within 0.1 of every vertex of the given polyline.
        /// </summary>
        private static Polyline TryToFindPolylineMatch(Polyline traceBoundaryPolyline, Transaction tr)
        {
            // Here the layer name is a string literal, while Find derives it from the enum.
            TypedValue[] filterlist = new TypedValue[]
            {
                    new TypedValue((int)DxfCode.Start, "LWPOLYLINE"),
                    new TypedValue((int)DxfCode.LayerName, "BRAVOTRAWall")
            };
            SelectionFilter filter = new SelectionFilter(filterlist);

            var document = Application.DocumentManager.MdiActiveDocument;
            PromptSelectionResult psr = document.Editor.SelectAll(filter);
            // Selection failure and an empty result throw different messages, but both abort the
            // lookup.
            if (psr.Status != PromptStatus.OK)
                throw new System.InvalidOperationException("promptStatus not OK in clicked point");

            if (psr.Value.Count == 0)
                throw new System.InvalidOperationException("no NSVWall polyline exists");

            foreach (ObjectId polylineQuried in psr.Value.GetObjectIds())
            {
                bool found = false;
                var polyline = tr.GetObject(polylineQuried, OpenMode.ForRead) as Polyline;
                // Rounding to one decimal can split close values. For example, 50.04 and 49.96
                // both round to 50.0 and pass, but 50.04 and 50.06 round to 50.0 and 50.1 and fail
                // despite being 0.02 apart.
                if (System.Math.Round(polyline.Area, 1) == System.Math.Round(traceBoundaryPolyline.Area, 1)
                    && System.Math.Round(polyline.Length, 1) == System.Math.Round(traceBoundaryPolyline.Length, 1))
                {
                    // The check runs one way only: each input vertex needs a candidate vertex
                    // nearby, and the candidate may have extra vertices. The input wall itself
                    // qualifies, so the result is the first qualifying polyline in selection
                    // order.
                    for (int traceBoundaryPointIndex = 0; traceBoundaryPointIndex < traceBoundaryPolyline.NumberOfVertices; traceBoundaryPointIndex++)
                    {
                        bool found2 = false;
                        Point3d point = traceBoundaryPolyline.GetPoint3dAt(traceBoundaryPointIndex);
                        for (int polylinePointIndex = 0; polylinePointIndex < polyline.NumberOfVertices; polylinePointIndex++)
                        {
                            // The Tolerance(.1, .1) makes points equal when they lie within 0.1 of
                            // each other.
                            if (polyline.GetPoint3dAt(polylinePointIndex).IsEqualTo(point, new Tolerance(.1, .1)))
                            {
                                found2 = true;
                                break;
                            }
                        }
                        // The first input vertex without a nearby candidate vertex rejects this
                        // candidate.
                        if (!found2)
                        {
                            break;
                        }
                        // A candidate is accepted only on reaching the last input vertex with a
                        // match, so an input with no vertices never matches.
                        if (traceBoundaryPointIndex == traceBoundaryPolyline.NumberOfVertices - 1)
                        {
                            if (found2)
                            {
                                found = true;
                            }
                        }
                    }
                    if (found)
                    {
                        return polyline;
                    }
                }
            }
            // Reached when no candidate passes both the rounded measures and the vertex check.
            throw new System.InvalidOperationException("no NSVWall match found in clicked area");
        }
    }
}
