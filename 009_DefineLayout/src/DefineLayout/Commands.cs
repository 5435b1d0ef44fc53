/*
 * Holds two tools for the layout commands. BeamCreator runs one GardaVik beam definition in the
 * current linear or rectangular mode, and switches the stored mode when the definer reports the
 * other kind. BuildSingleSoffitStructure does all its geometry in the constructor. For an open
 * soffit whose ends touch the room wall, it splits the wall loop at those two points, closes each
 * side with the soffit into a polygon, picks one side from the soffit's xdata and makes a region
 * of it. A closed soffit instead cuts a hole in the room region. GetResult then packages that
 * state into a SoffitStructure.
 */
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.EditorInput;
using System;
using System.Windows.Forms;

using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Colors;
using NSVLibUtils;
using GardaVik;
using NorbeDor;
using PelnoFen.Enums;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using Document = Autodesk.AutoCAD.ApplicationServices.Document;
using Exception = System.Exception;

namespace DefineLayout
{
    public static class BeamCreator
    {
        /// <summary>
        /// Defines one beam in the current mode. Status is Cancel when no polyline comes back, and
        /// Modeless when the definer asks for the form. Modeless overrides Cancel because it is
        /// checked last.
        /// </summary>
        public static Polyline Create(out PromptStatus status)
        {
            status = PromptStatus.None;
            Polyline pl = new Polyline();
            string typ = string.Empty;
            var beamDefiner = new GardaVik.Beam.BeamDefiner(InputData.Unit, -1, -1, true);
            // When the linear definer reports typ "R", the next call opens the rectangular
            // definer, and "L" from the rectangular one switches back. This call still returns
            // whatever polyline it got.
            if (InputData.BeamCreationType == BeamCreationType.Linear)
            {
                pl = beamDefiner.DefineLinearBeam(out typ);


                if (typ == "R")
                {
                    InputData.BeamCreationType = BeamCreationType.Rectangular;
                }
            }
            else
            {

                pl = beamDefiner.DefineRectangularBeam(out typ);


                if (typ == "L")
                {
                    InputData.BeamCreationType = BeamCreationType.Linear;
                }

            }
            if (pl == null)
            {
                status = PromptStatus.Cancel;
            }

            if (beamDefiner.ShowForm)
            {
                status = PromptStatus.Modeless;
            }
            return pl;
        }
    }

    public class BuildSingleSoffitStructure
    {
        private Document _doc;
        private Database _db;
        /// <summary>
        /// Working copy of the user's soffit polyline; an open one runs from a start point to an
        /// end point on the wall.
        /// </summary>
        private Polyline _soffitFace = new Polyline();
        /// <summary>
        /// Wall side chosen for the soffit. It is the whole wall polyline for an inscribed soffit,
        /// or null when the soffit's ends are not on the wall.
        /// </summary>
        private Polyline _wallSegment = new Polyline();
        private RoomWalls _roomWalls;
        /// <summary>
        /// Region of the chosen side; for an inscribed soffit, the room region with the soffit cut
        /// out.
        /// </summary>
        private Region _region = new Region();
        /// <summary>
        /// Closed polygon made of the chosen wall side plus the soffit. For an inscribed soffit it
        /// keeps the empty polyline from this initializer.
        /// </summary>
        private Polyline _completePolyline = new Polyline();
        /// <summary>
        /// True only when the soffit polyline is closed.
        /// </summary>
        private bool _inscribed;

        /// <summary>
        /// The constructor does all the geometry, so GetResult only reads fields that are already
        /// set.
        /// </summary>
        public BuildSingleSoffitStructure(Document doc, Polyline soffitPolyline, RoomWalls roomWalls)
        {
            _doc = doc;
            _db = _doc.Database;

            _soffitFace = soffitPolyline.Clone() as Polyline;

            // A new RoomWalls is built from a clone of the wall polyline, so the splitting below
            // works on its own copy.
            _roomWalls = new RoomWalls(roomWalls.WallPolyline.Clone() as Polyline);
            FindWallSegment();

        }
        public SoffitStructure GetResult()
        {
            // A null wall segment marks a soffit whose ends were not on the wall.
            if (_wallSegment == null)
            {

                return null;
            }
            SoffitStructure soffitStructure = new SoffitStructure()
            {

                WallPolyline = _wallSegment,
                Region = _region,
                Inscribed = _inscribed,
                SoffitPolyline = _soffitFace,
                CompletePolyline = _completePolyline
            };
            soffitStructure.FindWallCorners();
            soffitStructure.FindSoffitCorners();
            // InRoomRegion is the room region united with this soffit's region. For an inscribed
            // soffit, _region is the room minus the soffit, so the union gives back the room
            // region.
            Region roomRegion = _roomWalls.WallRegion.Clone() as Region;
            // BoolUnite empties its argument, so a copy of _region is united and the Region stored
            // on the structure keeps its geometry.
            roomRegion.BooleanOperation(BooleanOperationType.BoolUnite, _region.Clone() as Region);
            soffitStructure.InRoomRegion = roomRegion;
            return soffitStructure;

        }

        private void FindWallSegment()
        {
            // A closed soffit lies inside the room. The whole wall becomes its wall segment, and
            // its region is the room with the soffit removed.
            if (_soffitFace.Closed)
            {

                _inscribed = true;

                _wallSegment = _roomWalls.WallPolyline;
                _region = CreateInscribedSoffitRegion();
                return;
            }
            int numVertices;
            numVertices = _soffitFace.NumberOfVertices - 1;
            // Both soffit ends must sit on the wall polyline. Otherwise a message box is shown,
            // and the fields set to null make GetResult return null.
            if (!NSVLibUtils.Check.IsPointOnPolyline(_roomWalls.WallPolyline, _soffitFace.GetPoint3dAt(0)) ||
                !NSVLibUtils.Check.IsPointOnPolyline(_roomWalls.WallPolyline, _soffitFace.GetPoint3dAt(numVertices)))
            {

                MessageBox.Show("\nSelected polyline startpoint or endpoint is not on wall polyline.\nSelect a valid polyline!");

                _wallSegment = null;
                _region = null;
                _completePolyline = null;

                return;
            }


            // A polyline parameter counts vertices. The integer part is the start vertex of a
            // segment and the fraction is the position along that segment, so 1.4 lies 40% of the
            // way from vertex 1 to vertex 2.
            Point3d startPointOnWall = _roomWalls.WallPolyline.GetClosestPointTo(_soffitFace.StartPoint, false);
            double startParam = _roomWalls.WallPolyline.GetParameterAtPoint(startPointOnWall);
            Point3d endPointOnWall = _roomWalls.WallPolyline.GetClosestPointTo(_soffitFace.EndPoint, false);
            double endParam = _roomWalls.WallPolyline.GetParameterAtPoint(endPointOnWall);


            Polyline wallSegment1 = new Polyline();
            Polyline completePolyline1 = new Polyline();
            Polyline wallSegment2 = new Polyline();
            Polyline completePolyline2 = new Polyline();
            // Each helper walks the wall vertices forward from the lower parameter, and this
            // branch keeps that order whichever soffit end has the lower parameter. Equal
            // parameters go to the second helper.
            if (startParam < endParam)
                StartParamLessThanEndParam(startParam, endParam, out wallSegment1, out wallSegment2, out completePolyline1, out completePolyline2);

            else
            {

                EndParamLessThanStartParam(startParam, endParam, out wallSegment1, out wallSegment2, out completePolyline1, out completePolyline2);
            }
            try
            {
                Polyline wallSegment = new Polyline();
                Polyline wallSegmentr = new Polyline();
                Polyline completePolyline = new Polyline();
                Polyline completePolylinerr = new Polyline();


                // The smaller pick takes completePolyline2 only when completePolyline1 is strictly
                // larger, so equal areas go to side 1. The reference check then pairs each polygon
                // with its wall side, and the "r" variables hold the other side.
                completePolyline = FindSmallerPolyline(completePolyline1, completePolyline2);
                if (completePolyline == completePolyline1)
                {
                    wallSegment = wallSegment1;
                    completePolyline = completePolyline1;
                    wallSegmentr = wallSegment2;
                    completePolylinerr = completePolyline2;
                }
                else
                {
                    wallSegment = wallSegment2;
                    completePolyline = completePolyline2;
                    wallSegmentr = wallSegment1;
                    completePolylinerr = completePolyline1;
                }








                // Only xdata reading "smaller area" keeps the smaller side. "larger area", missing
                // xdata or an app name that is not yet registered all select the larger side.
                string str = ReadXdata(_soffitFace, "Layout App");

                if (str == "smaller area")
                {
                    _wallSegment = wallSegment;
                    _completePolyline = completePolyline;

                }
                else
                {
                    _wallSegment = wallSegmentr;
                    _completePolyline = completePolylinerr;
                }
                // The region is built from whichever closed polygon was chosen.
                _region = NSVLibUtils.Bahrani.Utilities.ToRegion(_completePolyline);
            }
            catch (Exception)
            {

                // Any exception raised while choosing the side is replaced by this one.
                throw new Exception("error while defining which side is soffit");
            }
        }


        private Polyline FindSmallerPolyline(Polyline completePolyline1, Polyline completePolyline2)
        {
            Polyline smallerPolyline = new Polyline();
            if (completePolyline1.Area > completePolyline2.Area)
            {
                smallerPolyline = completePolyline2;

            }
            else
            {
                smallerPolyline = completePolyline1;
            }
            return smallerPolyline;
        }
        /// <summary>
        /// Example on a closed wall with vertices V0 to V5, start 1.4 and end 3.7. Side one:
        /// wallSegment1 is P(1.4), V2, V3, P(3.7), and completePolyline1 is V2, V3 followed by the
        /// soffit reversed. Side two: wallSegment2 is P(3.7), V4, V5, V0, V1, P(1.4), and
        /// completePolyline2 is V4, V5, V0, V1 followed by the soffit forward. Both polygons are
        /// closed after loop removal.
        /// </summary>
        private void StartParamLessThanEndParam(double startParam, double endParam, out Polyline wallSegment1, out Polyline wallSegment2, out Polyline completePolyline1, out Polyline completePolyline2)
        {
            // Points at fractional parameters are 3D. They are converted to 2D in a plane through
            // the origin, whose normal is the current UCS Z axis, before being added as vertices.
            Matrix3d matrix = _doc.Editor.CurrentUserCoordinateSystem;

            Point3d o = new Point3d(0.0, 0.0, 0.0);

            Vector3d vectorN = new Vector3d(0.0, 0.0, 1.0);
            vectorN = vectorN.TransformBy(matrix);
            Plane plane = new Plane(o, vectorN);



            wallSegment1 = new Polyline();
            completePolyline1 = new Polyline();
            var vertices = _roomWalls.WallPolyline.GetPointAtParameter(startParam).Convert2d(plane);
            wallSegment1.AddVertexAt(wallSegment1.NumberOfVertices, vertices, 0, 0, 0);

            // Ceiling and Floor keep only the whole vertices lying between the two cut parameters.
            // With 1.4 and 3.7 the loop visits vertices 2 and 3.
            for (int i = (int)Math.Ceiling(startParam); i <= Math.Floor(endParam); i++)
            {
                vertices = _roomWalls.WallPolyline.GetPoint2dAt(i);
                wallSegment1.AddVertexAt(wallSegment1.NumberOfVertices, vertices, 0, 0, 0);
                completePolyline1.AddVertexAt(completePolyline1.NumberOfVertices, vertices, 0, 0, 0);
            }
            vertices = _roomWalls.WallPolyline.GetPointAtParameter(endParam).Convert2d(plane);
            wallSegment1.AddVertexAt(wallSegment1.NumberOfVertices, vertices, 0, 0, 0);
            wallSegment1 = NSVLibUtils.PolylineUtils.RemoveLoopsFromPolyline(wallSegment1);


            // Walking the soffit backward runs it from its end point to its start point, so the
            // polygon continues from where the wall walk stopped.
            for (int j = _soffitFace.NumberOfVertices - 1; j >= 0; j--)
            {
                vertices = _soffitFace.GetPoint2dAt(j);
                completePolyline1.AddVertexAt(completePolyline1.NumberOfVertices, vertices, 0, 0, 0);
            }
            completePolyline1 = NSVLibUtils.PolylineUtils.RemoveLoopsFromPolyline(completePolyline1);
            completePolyline1.Closed = true;



            completePolyline2 = new Polyline();
            wallSegment2 = new Polyline();
            vertices = _roomWalls.WallPolyline.GetPointAtParameter(endParam).Convert2d(plane);
            wallSegment2.AddVertexAt(wallSegment2.NumberOfVertices, vertices, 0, 0, 0);

            // The other side goes from the end parameter to the last vertex, then wraps to vertex
            // 0, treating the wall as a loop.
            for (int i = (int)Math.Ceiling(endParam); i < _roomWalls.WallPolyline.NumberOfVertices; i++)
            {
                vertices = _roomWalls.WallPolyline.GetPoint2dAt(i);
                wallSegment2.AddVertexAt(wallSegment2.NumberOfVertices, vertices, 0, 0, 0);
                completePolyline2.AddVertexAt(completePolyline2.NumberOfVertices, vertices, 0, 0, 0);
            }
            // Wrapping stops at Floor(startParam), the last whole vertex before the start point.
            for (int i = 0; i <= Math.Floor(startParam); i++)
            {
                vertices = _roomWalls.WallPolyline.GetPoint2dAt(i);
                wallSegment2.AddVertexAt(wallSegment2.NumberOfVertices, vertices, 0, 0, 0);
                completePolyline2.AddVertexAt(completePolyline2.NumberOfVertices, vertices, 0, 0, 0);

            }
            vertices = _roomWalls.WallPolyline.GetPointAtParameter(startParam).Convert2d(plane);
            wallSegment2.AddVertexAt(wallSegment2.NumberOfVertices, vertices, 0, 0, 0);

            wallSegment2 = NSVLibUtils.PolylineUtils.RemoveLoopsFromPolyline(wallSegment2);

            // Here the soffit is added forward, from P(startParam) to P(endParam). The closing
            // edge then joins it to the first wall vertex after the end point.
            for (int j = 0; j < _soffitFace.NumberOfVertices; j++)
            {
                vertices = _soffitFace.GetPoint2dAt(j);
                completePolyline2.AddVertexAt(completePolyline2.NumberOfVertices, vertices, 0, 0, 0);
            }

            completePolyline2 = NSVLibUtils.PolylineUtils.RemoveLoopsFromPolyline(completePolyline2);
            completePolyline2.Closed = true;



        }

        /// <summary>
        /// Mirror of the other helper for a soffit whose start parameter is the larger one. Example
        /// with start 3.7 and end 1.4: completePolyline1 is the soffit forward followed by V2, V3,
        /// and wallSegment1 is P(1.4), V2, V3, P(3.7). wallSegment2 is P(3.7), V4, V5, V0, V1,
        /// P(1.4), and completePolyline2 is V4, V5, V0, V1 followed by the soffit reversed.
        /// </summary>
        private void EndParamLessThanStartParam(double startParam, double endParam, out Polyline wallSegment1, out Polyline wallSegment2, out Polyline completePolyline1, out Polyline completePolyline2)
        {
            Matrix3d matrix = _doc.Editor.CurrentUserCoordinateSystem;

            Point3d o = new Point3d(0.0, 0.0, 0.0);

            Vector3d vectorN = new Vector3d(0.0, 0.0, 1.0);
            vectorN = vectorN.TransformBy(matrix);
            Plane plane = new Plane(o, vectorN);


            completePolyline1 = new Polyline();
            Point2d vertices = new Point2d();

            // The soffit runs forward from its start to its end point, where the following wall
            // walk begins.
            for (int j = 0; j < _soffitFace.NumberOfVertices; j++)
            {
                vertices = _soffitFace.GetPoint2dAt(j);
                completePolyline1.AddVertexAt(completePolyline1.NumberOfVertices, vertices, 0, 0, 0);
            }

            wallSegment1 = new Polyline();
            vertices = _roomWalls.WallPolyline.GetPointAtParameter(endParam).Convert2d(plane);
            wallSegment1.AddVertexAt(wallSegment1.NumberOfVertices, vertices, 0, 0, 0);
            for (int i = (int)Math.Ceiling(endParam); i <= Math.Floor(startParam); i++)
            {
                vertices = _roomWalls.WallPolyline.GetPoint2dAt(i);
                wallSegment1.AddVertexAt(wallSegment1.NumberOfVertices, vertices, 0, 0, 0);
                completePolyline1.AddVertexAt(completePolyline1.NumberOfVertices, vertices, 0, 0, 0);
            }

            vertices = _roomWalls.WallPolyline.GetPointAtParameter(startParam).Convert2d(plane);
            wallSegment1.AddVertexAt(wallSegment1.NumberOfVertices, vertices, 0, 0, 0);
            wallSegment1 = NSVLibUtils.PolylineUtils.RemoveLoopsFromPolyline(wallSegment1);

            completePolyline1 = NSVLibUtils.PolylineUtils.RemoveLoopsFromPolyline(completePolyline1);
            completePolyline1.Closed = true;



            wallSegment2 = new Polyline();
            // vertices still holds the point at startParam from above, so the second wall side
            // starts there.
            wallSegment2.AddVertexAt(wallSegment2.NumberOfVertices, vertices, 0, 0, 0);


            completePolyline2 = new Polyline();

            for (int i = (int)Math.Ceiling(startParam); i < _roomWalls.WallPolyline.NumberOfVertices; i++)
            {
                vertices = _roomWalls.WallPolyline.GetPoint2dAt(i);
                wallSegment2.AddVertexAt(wallSegment2.NumberOfVertices, vertices, 0, 0, 0);
                completePolyline2.AddVertexAt(completePolyline2.NumberOfVertices, vertices, 0, 0, 0);
            }
            for (int i = 0; i <= Math.Floor(endParam); i++)
            {
                vertices = _roomWalls.WallPolyline.GetPoint2dAt(i);
                wallSegment2.AddVertexAt(wallSegment2.NumberOfVertices, vertices, 0, 0, 0);
                completePolyline2.AddVertexAt(completePolyline2.NumberOfVertices, vertices, 0, 0, 0);
            }



            vertices = _roomWalls.WallPolyline.GetPointAtParameter(endParam).Convert2d(plane);
            wallSegment2.AddVertexAt(wallSegment2.NumberOfVertices, vertices, 0, 0, 0);
            wallSegment2 = NSVLibUtils.PolylineUtils.RemoveLoopsFromPolyline(wallSegment2);
            // The soffit is added reversed, from its end point back to its start point. The
            // closing edge then joins it to the first wall vertex after the start point.
            for (int j = _soffitFace.NumberOfVertices - 1; j >= 0; j--)
            {
                vertices = _soffitFace.GetPoint2dAt(j);
                completePolyline2.AddVertexAt(completePolyline2.NumberOfVertices, vertices, 0, 0, 0);
            }

            completePolyline2 = NSVLibUtils.PolylineUtils.RemoveLoopsFromPolyline(completePolyline2);
            completePolyline2.Closed = true;


        }

        /// <summary>
        /// Region.CreateFromCurves turns the closed soffit into a region. That region is subtracted
        /// from a clone of the room region, leaving the room with the soffit cut out.
        /// </summary>
        private Region CreateInscribedSoffitRegion()
        {
            DBObjectCollection collection = new DBObjectCollection();
            collection.Add(_soffitFace);
            Region soffitRegion = Region.CreateFromCurves(collection)[0] as Region;

            Region roomRegion = _roomWalls.WallRegion.Clone() as Region;
            roomRegion.BooleanOperation(BooleanOperationType.BoolSubtract, soffitRegion);
            return roomRegion;
        }
        /// <summary>
        /// Returns "smaller area" or "larger area" for the first string entry (type code 1000) that
        /// matches either one, ignoring case, and null otherwise. When appName is not yet
        /// registered, it is added to the registered-application table and committed, and null is
        /// returned, because no entity can carry xdata under an unregistered name.
        /// </summary>
        public string ReadXdata(Entity soffitPolyline, string appName)
        {

            using (Transaction trans = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
            {
                RegAppTable regTable = (RegAppTable)trans.GetObject(Application.DocumentManager.MdiActiveDocument.Database.RegAppTableId, OpenMode.ForRead);

                if (!regTable.Has(appName))
                {
                    using (RegAppTableRecord regRecord = new RegAppTableRecord())
                    {
                        regRecord.Name = appName;
                        regTable.UpgradeOpen();
                        regTable.Add(regRecord);
                        regTable.DowngradeOpen();
                        trans.AddNewlyCreatedDBObject(regRecord, true);
                        trans.Commit();
                    }
                    return null;

                }
                ResultBuffer xdata = soffitPolyline.GetXDataForApplication(appName);
                if (xdata == null)
                {
                    return null;
                }
                foreach (var v in xdata.AsArray())
                {
                    if (v.TypeCode == 1000 && v.Value.ToString().ToLower() == "smaller area")
                    {

                        return "smaller area";
                    }
                    if (v.TypeCode == 1000 && v.Value.ToString().ToLower() == "larger area")
                    {

                        return "larger area";
                    }

                }
                trans.Commit();
                return null;
            }
        }
    }
}
