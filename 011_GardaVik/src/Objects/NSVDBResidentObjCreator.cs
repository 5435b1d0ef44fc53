/*
 * Turns user-drawn rectangles and circles into invisible obstacle entities on the Objects layer,
 * tagged with type, elevation and thickness in extended data. CreatePolyline puts a four-vertex
 * rectangle in corner order with SortPl. For diffusers and door openings it snaps the rectangle
 * onto the wall or a soffit with StickToPl and clips it to the wall region. CreateCircle copies a
 * circle as is. Both first call DeleteOldObstacles to erase earlier hidden obstacles under the new
 * shape, then draw the entity, and only then call AddXData, which reopens the entity by its
 * database id.
 */
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Gile.AutoCAD.R20.Geometry;
using NSVLibUtils;
using NSVLibUtils.Welmebex;
using PelnoFen.Enums.BRAVOTRAObjects;
using System;
using System.Collections.Generic;
using System.Linq;
using ObjectUtils = NSVLibUtils.ObjectsUtils;

namespace GardaVik.Objects
{
    class NSVDBResidentObjCreator
    {
        /// <summary>
        /// Set after the first "not on any wall or soffit" message so later calls skip the message
        /// box; nothing in this class clears it.
        /// </summary>
        public static bool HasShownOnWallError { get; private set; }


        public static void CreatePolyline(Polyline obstaclePl, ObjectType objectType, double thickness, double elevation, PelnoFen.Enums.Unit _unit)
        {
            var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            var db = doc.Database;

            // Stays an empty region when no wall is defined; it is only used as the clipping
            // operand for diffusers and door openings.
            var wallReg = new Region();
            if (Structures.Wall != null)
            {
                wallReg = Structures.Wall.ToRegion();
            }

            // Only four-vertex outlines are handled, because SortPl and ExtendPl assume a
            // rectangle; anything else is ignored without a message.
            if (obstaclePl.NumberOfVertices != 4)
                return;


            var obsType = objectType;

            // Other object types keep this outline grown by 0.1 on every side, e.g. a 0..10 square
            // becomes -0.1..10.1; only diffusers and door openings replace it below.
            var overLengthPl = ExtendPl(SortPl(obstaclePl), 0.1);
            var obstacleReg = overLengthPl.ToRegion();
            if (objectType == ObjectType.Diffuser || objectType == ObjectType.DoorOpening)
            {
                // Door openings are always snapped to the wall, diffusers only when a vertex lies
                // within IsDiffuserOnWall's tolerance; the snapped outline is then cut down to its
                // overlap with the wall region.
                if (objectType == ObjectType.DoorOpening || IsDiffuserOnWall(obstaclePl))
                {
                    obstaclePl = StickToPl(obstaclePl, Structures.Wall);
                    obstaclePl = SortPl(obstaclePl);
                    obstacleReg = obstaclePl.ToRegion();
                    // A clone is passed so wallReg itself stays unchanged for the soffit branch
                    // below.
                    obstacleReg.BooleanOperation(BooleanOperationType.BoolIntersect, wallReg.Clone() as Region);
                }
                // Runs after the wall branch, so an outline near a soffit is snapped to the
                // soffit, then to the wall again, and clipped to the wall area minus the soffit.
                if (IsDiffuserOnSoffit(obstaclePl, out var soffit))
                {
                    obstaclePl = StickToPl(obstaclePl, soffit);
                    obstaclePl = StickToPl(obstaclePl, Structures.Wall);
                    obstaclePl = SortPl(obstaclePl);
                    obstacleReg = obstaclePl.ToRegion();
                    var soff = wallReg.Clone() as Region;
                    soff.BooleanOperation(BooleanOperationType.BoolSubtract, soffit.ToRegion());
                    obstacleReg.BooleanOperation(BooleanOperationType.BoolIntersect, soff.Clone() as Region);
                }

                // Rechecks with the possibly moved outline; creation continues after the warning,
                // which appears at most once.
                if (!IsDiffuserOnWall(obstaclePl) && !IsDiffuserOnSoffit(obstaclePl, out _) && !HasShownOnWallError)
                {
                    System.Windows.Forms.MessageBox.Show("selected " + objectType.ToString() + " not located on any defined wall or soffit\n");
                    HasShownOnWallError = true;
                }
            }
            // An empty clip result, such as an outline lying entirely off the wall, creates
            // nothing and leaves old obstacles in place.
            if (obstacleReg.Area == 0)
                return;

            var obstacleToDraw = (obstacleReg.ToPolyline()[0] as Polyline);
            // Old hidden obstacles are cleared around the input outline, possibly moved by
            // StickToPl, before the new one is drawn, so the new entity cannot be among those
            // erased.
            DeleteOldObstacles(obstaclePl.Clone() as Polyline);
            // Drops the last vertex of the region's polyline before closing it; SortPl then needs
            // exactly four vertices left and throws otherwise.
            obstacleToDraw.RemoveVertexAt(obstacleToDraw.NumberOfVertices - 1);
            obstacleToDraw.Closed = true;
            obstacleToDraw = SortPl(obstacleToDraw);

            obstacleToDraw.Layer = PelnoFen.Enums.NSVLayers.Objects.ToString();
            obstacleToDraw.LineWeight = LineWeight.LineWeight060;
            // Obstacles are hidden; DeleteOldObstacles and NSVObjectCollection only pick up
            // invisible entities on this layer.
            obstacleToDraw.Visible = false;


            ObjectUtils.DrawObjects(db, obstacleToDraw);
            // Must follow DrawObjects, since AddXData opens the entity by its ObjectId.
            AddXData(obsType, obstacleToDraw, thickness, elevation, _unit);
        }

        /// <summary>
        /// Moves obstaclePl in place toward plToStickTo and returns the same instance. For each
        /// edge midpoint it takes the vector to the point LocalUtils finds on the target, keeps the
        /// shortest vector per rounded direction, then adds those shorter than minDis. E.g. a box 3
        /// from a wall on its left and 10 below a wall above gives (-3,0), as 10 is not under 5
        /// (non-Nim units).
        /// </summary>
        private static Polyline StickToPl(Polyline obstaclePl, Polyline plToStickTo)
        {
            var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            var db = doc.Database;

            var dic = new Dictionary<Vector2d, Vector2d>();
            // Snap tolerance: 50 in Nim units, 5 otherwise; larger gaps are left alone.
            var minDis = InputData.Unit == PelnoFen.Enums.Unit.Nim ? 50 : 5;

            for (int i = 0; i < obstaclePl.NumberOfVertices; i++)
            {
                var stp = obstaclePl.GetLineSegment2dAt(i).MidPoint;
                var reflect = LocalUtils.FindReflectionOnPolyline(stp.Convert3d(), plToStickTo, 100000).Convert2d();
                var diffVec = stp.GetVectorTo(reflect);
                var dir = new Vector2d(Math.Round(diffVec.GetNormal().X, 4), Math.Round(diffVec.GetNormal().Y, 4));
                // A midpoint already lying on the target leaves the whole outline unmoved.
                if (Math.Abs(dir.X) < 0.01 && Math.Abs(dir.Y) < 0.01)
                    return obstaclePl;

                // Opposite edges can reach the same target edge in the same direction; keeping
                // only the shortest vector stops that shift being added twice.
                if (dic.ContainsKey(dir))
                {
                    if (dic[dir].Length > diffVec.Length)
                        dic[dir] = diffVec;
                }
                else
                {
                    dic.Add(dir, diffVec);
                }
            }
            var net = new Vector2d(0, 0);
            foreach (var item in dic.Values)
            {
                if (item.Length < minDis)
                    net = net.Add(item);
            }
            obstaclePl.TransformBy(Matrix3d.Displacement(net.Convert3d()));
            return obstaclePl;
        }

        /// <summary>
        /// Returns the first soffit that any vertex lies within tolerance of (50 in Nim units, 2
        /// otherwise), trying vertices in order and soffits in list order; soffit is null when none
        /// match.
        /// </summary>
        public static bool IsDiffuserOnSoffit(Polyline obstaclePl, out Polyline soffit)
        {
            var minDis = InputData.Unit == PelnoFen.Enums.Unit.Nim ? 50 : 2;

            for (int i = 0; i < obstaclePl.NumberOfVertices; i++)
            {
                var pnt = obstaclePl.GetPoint3dAt(i);
                foreach (var stc in Structures.SoffitStructutes)
                {
                    if (LocalUtils.GetDistanceToPl(pnt, stc) <= minDis)
                    {
                        soffit = stc;
                        return true;
                    }
                }
            }
            soffit = null;
            return false;
        }

        /// <summary>
        /// True as soon as any vertex lies within tolerance of Structures.Wall.
        /// </summary>
        public static bool IsDiffuserOnWall(Polyline obstaclePl)
        {
            var minDis = InputData.Unit == PelnoFen.Enums.Unit.Nim ? 50 : 2;
            for (int i = 0; i < obstaclePl.NumberOfVertices; i++)
            {
                var pnt = obstaclePl.GetPoint3dAt(i);
                var dis = LocalUtils.GetDistanceToPl(pnt,Structures.Wall);
                if(dis <= minDis)
                    return true;

            }
            return false;
        }


        /// <summary>
        /// Replaces hidden obstacles whose centres fall inside obstacleCircle with a new invisible
        /// circle of the same centre and radius; circles are not snapped or clipped to the wall.
        /// </summary>
        public static void CreateCircle(Circle obstacleCircle, ObjectType objType, double thickness, double elevation, PelnoFen.Enums.Unit unit)
        {
            var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            var ed = doc.Editor;
            var db = doc.Database;

            DeleteOldObstacles(obstacleCircle.Clone() as Circle);

            var circle = new Circle();
            circle.Layer = PelnoFen.Enums.NSVLayers.Objects.ToString();
            circle.Visible = false;
            circle.Center = obstacleCircle.Center;
            circle.Radius = obstacleCircle.Radius;

            circle.LineWeight = LineWeight.LineWeight060;
            ObjectUtils.DrawObjects(db, circle);

            AddXData(objType, circle, thickness, elevation, unit);
        }

        /// <summary>
        /// Stores type, ToCeiling and Thickness as strings under NSV_XDATA_3; with Nim units both
        /// numbers are multiplied by 25.4, e.g. elevation 10 is stored as 254.
        /// </summary>
        private static void AddXData(PelnoFen.Enums.BRAVOTRAObjects.ObjectType objType, Entity entity, double thickness, double elevation, PelnoFen.Enums.Unit unit)
        {
            var db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;
            var convOrd = 1.0;
            if (unit == PelnoFen.Enums.Unit.Nim)
                convOrd = 25.4;
            using (var trans = db.TransactionManager.StartTransaction())
            {
                var polyline = trans.GetObject(entity.ObjectId, OpenMode.ForWrite) as Entity;

                var values = new Dictionary<string, string>();
                values.Add("type", objType.ToString());
                values.Add("ToCeiling", (elevation * convOrd).ToString());
                values.Add("Thickness", (thickness * convOrd).ToString());

                XDataUtil.SetXdata(trans, polyline, PelnoFen.Enums.NSVRegAppNames.NSV_XDATA_3.ToString(), values);
                trans.Commit();
            }
        }


        /// <summary>
        /// Returns a new closed polyline with the corners ordered min-X/min-Y, max-X/min-Y,
        /// max-X/max-Y, min-X/max-Y. Each corner is matched within 0.001, so only axis-aligned
        /// rectangles work; for other shapes First throws InvalidOperationException.
        /// </summary>
        private static Polyline SortPl(Polyline sourcePl)
        {
            var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            var db = doc.Database;
            if (sourcePl == null)
            {
                throw new ArgumentNullException(nameof(sourcePl));
            }

            if (sourcePl.NumberOfVertices != 4)
            {
                throw new ArgumentException("Polyline must have exactly 4 vertices.", nameof(sourcePl));
            }

            // Extract points from the polyline
            List<Point2d> points = new List<Point2d>();
            for (int i = 0; i < sourcePl.NumberOfVertices; i++)
            {
                points.Add(sourcePl.GetPoint2dAt(i));
            }

            // Find the bounding box
            double minX = points.Min(p => p.X);
            double maxX = points.Max(p => p.X);
            double minY = points.Min(p => p.Y);
            double maxY = points.Max(p => p.Y);

            // Actual corner points (assuming we're dealing with a rectangle)
            Point2d p1 = points.First(p => Math.Abs(p.X - minX) < 0.001 && Math.Abs(p.Y - minY) < 0.001);
            Point2d p2 = points.First(p => Math.Abs(p.X - maxX) < 0.001 && Math.Abs(p.Y - minY) < 0.001);
            Point2d p3 = points.First(p => Math.Abs(p.X - maxX) < 0.001 && Math.Abs(p.Y - maxY) < 0.001);
            Point2d p4 = points.First(p => Math.Abs(p.X - minX) < 0.001 && Math.Abs(p.Y - maxY) < 0.001);

            // Create the new polyline
            Polyline newPolyline = new Polyline();
            newPolyline.AddVertexAt(0, p1, 0, 0, 0);
            newPolyline.AddVertexAt(1, p2, 0, 0, 0);
            newPolyline.AddVertexAt(2, p3, 0, 0, 0);
            newPolyline.AddVertexAt(3, p4, 0, 0, 0);
            newPolyline.Closed = true;  // Assuming it's a closed shape

            return newPolyline;
        }

        /// <summary>
        /// Grows a rectangle by extensionValue on every side by moving each corner diagonally
        /// outward; the offsets follow SortPl's corner order, so the input must come from SortPl.
        /// </summary>
        private static Polyline ExtendPl(Polyline sourcePl, double extensionValue)
        {
            var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            var db = doc.Database;
            db.Pdmode = 34;

            var newPl = new Polyline();
            var extVec = new Vector2d(extensionValue, extensionValue);
            var extVec2 = new Vector2d(-extensionValue, extensionValue);
            // Push each corner outward by extensionValue in x and y directions
            Point2d p1 = sourcePl.GetPoint2dAt(0) + extVec.Negate();
            Point2d p2 = sourcePl.GetPoint2dAt(1) + extVec2.Negate();
            Point2d p3 = sourcePl.GetPoint2dAt(2) + extVec;
            Point2d p4 = sourcePl.GetPoint2dAt(3) + extVec2;

            newPl.AddVertexAt(0, p1, 0, 0, 0);
            newPl.AddVertexAt(1, p2, 0, 0, 0);
            newPl.AddVertexAt(2, p3, 0, 0, 0);
            newPl.AddVertexAt(3, p4, 0, 0, 0);
            newPl.Closed = true;  // Assuming it's a closed shape

            return newPl;
        }

        /// <summary>
        /// Erases hidden circles and lightweight polylines on the Objects layer whose centroid or
        /// centre lies in the search area and that carry a parseable type in NSV_XDATA_3. For
        /// polylines the area is the sorted outline grown by 3, so slightly offset earlier
        /// obstacles still match; for circles it is the circle itself.
        /// </summary>
        private static void DeleteOldObstacles(Entity sourceObj)
        {
            var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            var ed = doc.Editor;
            var db = doc.Database;
            db.Pdmode = 34;

            Region region;
            if (sourceObj is Polyline)
            {

                region = ExtendPl(SortPl(sourceObj as Polyline), 3).ToRegion();
            }
            else if (sourceObj is Circle)
            {
                region = (sourceObj as Circle).ToRegion();
            }
            else
                return;

            var tvs = new TypedValue[2];
            tvs[0] = new TypedValue((int)DxfCode.Start, "CIRCLE,LWPOLYLINE");
            tvs[1] = new TypedValue((int)DxfCode.LayerName, PelnoFen.Enums.NSVLayers.Objects.ToString());
            SelectionFilter filter = new SelectionFilter(tvs);
            var psr = ed.SelectAll(filter);
            if (psr.Status != Autodesk.AutoCAD.EditorInput.PromptStatus.OK)
                return;

            using (var trans = db.TransactionManager.StartTransaction())
            {
                foreach (var idToDelete in psr.Value.GetObjectIds())
                {
                    var obstacle = trans.GetObject(idToDelete, OpenMode.ForWrite) as Entity;
                    // Visible entities on the layer are left untouched.
                    if (obstacle.Visible == true)
                        continue;
                    Point3d obstacleCentroid;
                    if (obstacle is Polyline)
                    {
                        obstacleCentroid = (obstacle as Polyline).Centroid();
                    }
                    else if (obstacle is Circle)
                    {
                        obstacleCentroid = (obstacle as Circle).Center;
                    }
                    else
                        continue;

                    if (Check.IsPointInside(region, obstacleCentroid))
                    {
                        if (Enum.TryParse(XDataUtil.ReadXData(trans, obstacle.ObjectId, PelnoFen.Enums.NSVRegAppNames.NSV_XDATA_3.ToString(), "type"), out ObjectType objType))
                        {
                            obstacle.Erase();
                        }
                    }
                }
                trans.Commit();
            }
        }
    }
}
