/*
 * Finds the closed polyline that encloses a picked point and collects the soffit polylines
 * crossing it, storing both in Structures. Find scans every LWPOLYLINE in the drawing, and
 * GetSoffitsWithinWallPolyline selects soffit-layer polylines by a crossing polygon built from the
 * wall's vertices, rebuilding each through BuildSingleSoffitStructure.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using GardaVik.WallSoffit;
using PelnoFen;
using PelnoFen.Enums;
using NSVLibUtils;
using System;
using System.Collections.Generic;

namespace GardaVik.Objects
{
    internal class RoomWallsFinder
    {
        public static Autodesk.AutoCAD.DatabaseServices.Polyline Find(Point3d pickedPoint)
        {
            var doc = Application.DocumentManager.MdiActiveDocument;

            try
            {
                var returnedPl = new Polyline();
                using (var tr = doc.Database.TransactionManager.StartTransaction())
                {
                    // Every lightweight polyline in the drawing is a candidate; a failed selection
                    // aborts the transaction and throws, which the outer catch wraps.
                    var selRes = doc.Editor.SelectAll(new Autodesk.AutoCAD.EditorInput.SelectionFilter(new TypedValue[]
                    {
                    new TypedValue((int)DxfCode.Start, "LWPOLYLINE")
                    }));
                    if (selRes.Status != Autodesk.AutoCAD.EditorInput.PromptStatus.OK)
                    {
                        tr.Abort();
                        throw new Exception("could not detect nsv walls");
                    }
                    var selected = selRes.Value;
                    foreach (var id in selected.GetObjectIds())
                    {
                        var pl = tr.GetObject(id, OpenMode.ForRead) as Polyline;
                        // The first closed polyline that contains the point wins, so with nested
                        // outlines the result depends on selection order.
                        if (pl.Closed && pl.IsPointInside(pickedPoint))
                        {
                            // The clone stays usable after the transaction ends.
                            returnedPl = (Polyline)pl.Clone();
                            break;
                        }
                    }
                    tr.Commit();
                }
                // If nothing matched, returnedPl is still the vertex-less polyline from above,
                // which is what the zero-area check catches.
                if (returnedPl.Area == 0)
                    throw new Exception("Selected point was not inside a defined wall!");

                Structures.Wall = returnedPl;
                Structures.SoffitStructutes = GetSoffitsWithinWallPolyline(returnedPl);

                return returnedPl;
            }
            catch (Exception e)
            {
                // Any failure, including the two thrown above, reaches the caller with this
                // prefix, e.g. "Error while attempting to find walls and soffit: could not detect
                // nsv walls".
                throw new Exception("Error while attempting to find walls and soffit: " + e.Message);
            }
        }

        public static List<Polyline> GetSoffitsWithinWallPolyline(Polyline nSVWall)
        {
            var verticeCollection = new Point3dCollection();
            // Only vertices are collected, so arc segments of the wall become straight edges of
            // the selection polygon.
            for (int i = 0; i < nSVWall.NumberOfVertices; i++)
            {
                verticeCollection.Add(nSVWall.GetPoint3dAt(i));
            }
            var selectionFilter = new Autodesk.AutoCAD.EditorInput.SelectionFilter(new TypedValue[]
            {
                new TypedValue((int)DxfCode.Start, "LWPOLYLINE"),
                new TypedValue((int)DxfCode.LayerName, Enums.BRAVOTRALayers.BRAVOTRASoffit.ToString())
            });
            var doc = Application.DocumentManager.MdiActiveDocument;
            // A crossing selection also takes soffits that only partly overlap the wall polygon.
            var selected = doc.Editor.SelectCrossingPolygon(verticeCollection, selectionFilter);
            // No soffit in the polygon gives an empty list, which the diffuser checks go through.
            if (selected.Status != Autodesk.AutoCAD.EditorInput.PromptStatus.OK)
            {
                return new List<Polyline>();
            }
            var ids = selected.Value.GetObjectIds();

            var soffitStructures = new List<Polyline>();
            using (var tr = doc.Database.TransactionManager.StartOpenCloseTransaction())
            {
                foreach (var id in ids)
                {
                    var soffitPl = tr.GetObject(id, OpenMode.ForWrite) as Polyline;

                    // ChooseStructure leaves its result in the static _completePolyline, so it
                    // must be read right after each call, before the next soffit overwrites it.
                    BuildSingleSoffitStructure.ChooseStructure(doc, soffitPl, nSVWall);

                    var completed = BuildSingleSoffitStructure._completePolyline;

                    soffitStructures.Add(completed);
                }

                tr.Commit();
            }

            return soffitStructures;
        }
    }
}
