/*
 * Builds a SoffitStructure by working out which part of a room a soffit face cuts off. Create
 * first swaps a closed face for an inscribed open polyline. It then reads a "smaller area" or
 * "larger area" tag from the face's Layout App xdata and splits the room outline at the two points
 * where the face crosses it. Each piece is closed with the face's vertices to give two candidate
 * regions. It keeps the region whose size matches the tag, picks the room piece lying on that
 * region, disposes the unused curves and turns any failure into one exception message.
 */
using NSVLibUtils;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System;
using System.Linq;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using Document = Autodesk.AutoCAD.ApplicationServices.Document;
using static System.Windows.Forms.VisualStyles.VisualStyleElement;
using Polyline = Autodesk.AutoCAD.DatabaseServices.Polyline;

namespace Design_Assistant
{
    public class SoffitStructureFactory
    {    
        public static SoffitStructure Create(string name, Polyline _soffitFace, RoomWalls _room)
        {
            try
            {
                if (_soffitFace.Closed)
                {
                    // From here on the inscribed result replaces the caller's face, so the xdata
                    // read, the intersection and the vertex copying all use that polyline.
                    _soffitFace = CreateInscribedSoffitPolyline(_soffitFace, _room);
                }

                #region define the - soffit bounday -
                // ReadXdata returns only "smaller area", "larger area" or null, and it also
                // returns null on the call that first registers the app name in the drawing.
                var startorend = ReadXdata(_soffitFace, "Layout App");

                if (string.IsNullOrEmpty(startorend)) { throw new Exception("Soffit size not determined. remove this soffit and draw again!"); }
                #endregion

                //split the room into two polyline
                var intersectPnts = new Point3dCollection();
                // Neither curve is extended, so only real crossings are collected. Fewer than two
                // points makes the indexing below throw, and the catch rewraps that.
                _soffitFace.IntersectWith(_room.Polyline, Intersect.OnBothOperands, intersectPnts, IntPtr.Zero, IntPtr.Zero);
                
                double param1 = _room.Polyline.GetParameterAtPoint(intersectPnts[0]);
                double param2 = _room.Polyline.GetParameterAtPoint(intersectPnts[1]);
                // Duplicates are removed and the parameters sorted ascending, so 3.4 and 1.2
                // become [1.2, 3.4]. If both points give the same parameter only one split value
                // is left, and any result other than two pieces is rejected below.
                var divideBy = new DoubleCollection(new double[] { param1, param2 }.Distinct().OrderBy(x => x).ToArray());
                var splitCurves = _room.Polyline.GetSplitCurves(divideBy);

                if (splitCurves.Count != 2) { throw new Exception("soffit possibilities are more than two"); }

                // Each piece is cloned and closed with the face's inner vertices, so the two
                // regions share the face as a common edge.
                var wall1 = CreateSoffitStructure(splitCurves[0] as Polyline, _soffitFace);
                var wall2 = CreateSoffitStructure(splitCurves[1] as Polyline, _soffitFace);

                Polyline partialRoomWall;
                Polyline otherWall;

                // On equal areas wall2 becomes partialRoomWall. For areas 12 and 30, the 12 region
                // is partialRoomWall and the 30 region is otherWall.
                if (wall1.Area < wall2.Area)
                {
                    partialRoomWall = wall1;
                    otherWall = wall2;
                }
                else
                {
                    partialRoomWall = wall2;
                    otherWall = wall1;
                }
                if (startorend == "smaller area")
                {
                    // Only the smaller region is kept in this branch, so the larger one is
                    // released here.
                    otherWall.Dispose();
                    var soffitPolyline = splitCurves[0] as Polyline;

                    // Both regions contain the face, so the room piece's midpoint is what shows
                    // which piece belongs to the kept region. The piece that is not used is
                    // disposed.
                    var soffitMiddlePnt = soffitPolyline.GetPointAtDist(soffitPolyline.Length / 2);

                    if (!Check.IsPointOnPolyline(partialRoomWall, soffitMiddlePnt))
                    {
                        soffitPolyline = splitCurves[1] as Polyline;
                        splitCurves[0].Dispose();
                    }
                    else
                    {
                        splitCurves[1].Dispose();
                    }

                   var ss = new SoffitStructure(soffitPolyline, _soffitFace, partialRoomWall, name);

                    return ss;
                }
                else
                {
                    // This mirrors the branch above for the "larger area" tag: the smaller region
                    // is disposed and otherWall is kept.
                    partialRoomWall.Dispose();
                    var soffitPolyline = splitCurves[0] as Polyline;

                    var soffitMiddlePnt = soffitPolyline.GetPointAtDist(soffitPolyline.Length / 2);

                    if (!Check.IsPointOnPolyline(otherWall, soffitMiddlePnt))
                    {
                        soffitPolyline = splitCurves[1] as Polyline;
                        splitCurves[0].Dispose();
                    }
                    else
                    {
                        splitCurves[1].Dispose();
                    }

                    var ss = new SoffitStructure(soffitPolyline, _soffitFace, otherWall, name);

                    return ss;
                }                
            }
            catch (Exception ex)
            {
                // Every inner exception, including the ones thrown above, comes out as a plain
                // Exception carrying only the prefixed message, without the original as inner
                // exception.
                throw new Exception("error while defining which side is soffit: " + ex.Message);
            }
        }

        /// <summary>
        /// If appName is not yet in the regapp table, it is registered and committed and null is
        /// returned without looking at the entity. Otherwise the entity's xdata is scanned for the
        /// first string (type code 1000) matching "smaller area" or "larger area" ignoring case,
        /// and the lowercase form is returned. No xdata or no match gives null.
        /// </summary>
        public static string? ReadXdata(Entity soffitPolyline, string appName)
        {

            using (var tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartTransaction())
            {
                //Get the Regapp Table
                var regAppTable = (RegAppTable)
                  tr.GetObject(Application.DocumentManager.MdiActiveDocument.Database.RegAppTableId, OpenMode.ForRead);

                //check if the reg app is registered, register it otherwise
                if (!regAppTable.Has(appName))
                {
                    using (var regAppTableRec = new RegAppTableRecord())
                    {
                        regAppTableRec.Name = appName;
                        // The table is opened for write just for the add, and the record must be
                        // in the table before AddNewlyCreatedDBObject hands it to the transaction.
                        regAppTable.UpgradeOpen();
                        regAppTable.Add(regAppTableRec);
                        regAppTable.DowngradeOpen();
                        tr.AddNewlyCreatedDBObject(regAppTableRec, true);
                        tr.Commit();
                    }

                    return null;
                }

                var rBuffer = soffitPolyline.GetXDataForApplication(appName);

                if (rBuffer == null) { return null; }

                foreach (TypedValue tv in rBuffer.AsArray())
                {
                    // Because of ToLower, "Smaller Area" also matches, and the first matching
                    // value wins.
                    if (tv.TypeCode == 1000 && tv.Value.ToString().ToLower() == "smaller area") { return "smaller area";  }

                    if (tv.TypeCode == 1000 && tv.Value.ToString().ToLower() == "larger area") { return "larger area"; }
                }

                tr.Commit();

                return null;
            }
        }

        /// <summary>
        /// Returns a closed clone of the room piece extended with the face's vertices at index 1
        /// through NumberOfVertices-2. The face's first and last vertices are left out, and the
        /// piece's own two ends close that gap.
        /// </summary>
        private static Polyline CreateSoffitStructure(Polyline partialWall, Polyline _soffitFace)
        {
            var SoffuitAndWall = partialWall.Clone() as Polyline;

            //traverse from the side that is not connected to soffit face to construct the whole face
            if (SoffuitAndWall.GetPoint3dAt(0) != _soffitFace.GetPoint3dAt(0))
            { 
                // The piece does not start at the face's first vertex, so the inner face vertices
                // are appended in forward order. Bulge and widths of 0 make each added segment
                // straight.
                for (int i = 1; i < _soffitFace.NumberOfVertices - 1; i++)
                {
                    SoffuitAndWall.AddVertexAt(SoffuitAndWall.NumberOfVertices, _soffitFace.GetPoint2dAt(i), 0.0, 0.0, 0.0);
                }
            }
            else
            {
                // The piece starts at the face's first vertex, so each inner vertex is inserted at
                // index 0 and they end up reversed. For a 4-vertex face the piece then begins v2,
                // v1, then its old start.
                for (int i = 1; i < _soffitFace.NumberOfVertices - 1; i++)
                {
                    SoffuitAndWall.AddVertexAt(0, _soffitFace.GetPoint2dAt(i), 0.0, 0.0, 0.0);
                }
            }

            // Closing joins the last vertex back to the first, which completes the region so its
            // Area can be compared in Create.
            SoffuitAndWall.Closed = true;            

            return SoffuitAndWall;
        }

        /// <summary>
        /// Works on a closed clone so the caller's polyline is left untouched. The room outline and
        /// the clone go to Inscribed.OpenInscribed, whose result replaces the face in Create.
        /// </summary>
        private static Polyline CreateInscribedSoffitPolyline(Polyline _soffitFace, RoomWalls _room)
        {
            var polyline = _soffitFace.Clone() as Polyline;
            polyline.Closed = true;
            
            var inscribed = new Inscribed(_room.Polyline);
            var newPolyline = inscribed.OpenInscribed(polyline);
            
            return newPolyline;
        }

    }
}
