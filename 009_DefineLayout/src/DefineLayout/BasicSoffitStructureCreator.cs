/*
 * Lets the user add soffits to one room through a keyword prompt loop, and holds two helpers for
 * finding and checking soffit polylines. Each "Add soffit" choice has the GardaVik definer draw an
 * aligned soffit against a copy of the room's wall polyline. BuildSingleSoffitStructure then turns
 * that soffit into a SoffitStructure, which is kept in a list for the room. The loop runs until
 * the user picks the next room or cancels.
 */
using System.Collections.Generic;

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

namespace DefineLayout
{
    public class BasicSoffitStructureCreator
    {



        /// <summary>
        /// Returns Cancel when the prompt is cancelled and OK when the next room is chosen. Any
        /// other keyword result repeats the prompt.
        /// </summary>
        public static PromptStatus GetSoffitStructuresInsideRoom(RoomWalls roomWall)
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            List<SoffitStructure> soffitStructures = new List<SoffitStructure>();
            // The definer gets a clone of the wall polyline rather than the room's own polyline
            // object.
            GardaVik.WallSoffit.SoffitDefiner gs = new GardaVik.WallSoffit.SoffitDefiner(InputData.Unit, roomWall.WallPolyline.Clone() as Polyline);
            while (true)
            {
                PromptKeywordOptions pKeyOpts = new PromptKeywordOptions("");
                pKeyOpts.Message = "\nChoose option:";
                pKeyOpts.Keywords.Add("Next room");
                pKeyOpts.Keywords.Add("Add soffit");
                pKeyOpts.Keywords.Default = "Next room";
                pKeyOpts.AllowNone = false;
                PromptResult pKeyRes = doc.Editor.GetKeywords(pKeyOpts);
                if (pKeyRes.Status == PromptStatus.Cancel)
                {
                    return PromptStatus.Cancel;
                }
                // The tests compare against "Next" and "Add", not against the full keyword text.
                if (pKeyRes.StringResult == "Next")
                {
                    return PromptStatus.OK;
                }
                else if (pKeyRes.StringResult == "Add")
                {
                    Polyline soffitPolyline = gs.DefineAlignedSoffit();
                    if (soffitPolyline != null)
                    {
                        // A soffit is kept only when the definer returns a polyline and the
                        // builder yields a structure. The builder yields null when the soffit's
                        // ends are not on the wall.
                        BuildSingleSoffitStructure buildSingleSoffitStructure = new BuildSingleSoffitStructure(doc, soffitPolyline, roomWall);
                        SoffitStructure soffitStructure = buildSingleSoffitStructure.GetResult();
                        if (soffitStructure != null)
                        {
                            soffitStructures.Add(soffitStructure);
                        }
                    }
                }


            }

        }
        /// <summary>
        /// Collects LWPOLYLINEs on layer "BRAVOTRASoffit" whose first segment midpoint lies inside the
        /// room region. An empty list is returned when the selection finds nothing.
        /// </summary>
        private static List<Polyline> FindSoffitsInRoom(RoomWalls roomWall)
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            Editor ed = doc.Editor;
            List<Polyline> soffitList = new List<Polyline>();
            TypedValue[] tvs = new TypedValue[2]
            {
        new TypedValue((int)DxfCode.LayerName, "BRAVOTRASoffit"),

        new TypedValue((int)DxfCode.Start, "LWPOLYLINE")
            };
            SelectionFilter selFlt = new SelectionFilter(tvs);
            // SelectAll scans the whole drawing, so the room test below is what limits the result
            // to this room.
            PromptSelectionResult psr = ed.SelectAll(selFlt);
            if (psr.Status != PromptStatus.OK)
            {
                return soffitList;
            }
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                foreach (ObjectId entId in psr.Value.GetObjectIds())
                {
                    Polyline p = tr.GetObject(entId, OpenMode.ForRead) as Polyline;

                    if (p != null)
                        if (NSVLibUtils.Check.IsPointInside(roomWall.WallRegion, p.GetLineSegmentAt(0).MidPoint))

                            soffitList.Add(p);
                }
                tr.Commit();
            }
            return soffitList;
        }
        /// <summary>
        /// A closed polyline passes at once. An open one must meet the wall in exactly two points,
        /// and both its first and last vertex must lie on the wall polyline. Example: an open
        /// three-vertex polyline whose ends sit on the wall and whose middle runs inside the room
        /// gives two intersections and passes. One that also crosses the wall twice between its
        /// ends gives four and fails.
        /// </summary>
        private static bool IsValidSoffit(Polyline pl, Polyline wallPolyline)
        {
            // A polyline with fewer than two vertices has no segment to test.
            if (pl == null || pl.NumberOfVertices <= 1)
            {
                return false;
            }
            if (pl.Closed)
                return true;
            Point3dCollection points = new Point3dCollection();
            pl.IntersectWith(wallPolyline, Intersect.OnBothOperands, points, IntPtr.Zero, IntPtr.Zero);
            if (points.Count != 2)
            {
                return false;
            }

            if (!NSVLibUtils.Check.IsPointOnPolyline(wallPolyline, pl.GetPoint3dAt(0)))
            {
                return false;
            }

            if (!NSVLibUtils.Check.IsPointOnPolyline(wallPolyline, pl.GetPoint3dAt(pl.NumberOfVertices - 1)))
            {
                return false;
            }

            return true;
        }

    }
}
