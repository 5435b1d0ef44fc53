/*
 * Finds which wall outline encloses a picked point. It selects every lightweight polyline on the
 * BRAVOTRAWall layer in the active drawing, turns each one into a region in turn, and returns a
 * copy of the first whose region contains the point. An empty selection and a selection with no
 * match both end in the same ArgumentException.
 */
using Acad = Autodesk.AutoCAD.DatabaseServices;
using Acrx = Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using NSVLibUtils;
using NSVLibUtils.Welmebex;
using System;
using PelnoFen.Enums;

namespace Design_Assistant
{
    public static class FindWallsAndSoffit
    {
        /// <summary>
        /// Returns the first BRAVOTRAWall lightweight polyline whose region contains the picked point.
        /// Throws if none is found.
        /// </summary>
        public static Polyline GetWallsAndSoffitbyClick(Point3d pickedPoint)
        {
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Editor ed = doc.Editor;

            // Both conditions must hold: the entity type must be LWPOLYLINE and the layer name
            // must match exactly.
            var filter = new SelectionFilter(new TypedValue[]
            {
                        new TypedValue((int) DxfCode.Start, "LWPOLYLINE"),
                        new TypedValue((int) DxfCode.LayerName,BRAVOTRALayers.BRAVOTRAWall.ToString())
            });

            var resultFinder = ed.SelectAll(filter);

            // SelectAll returns a non-OK status when nothing matches the filter, so Value is only
            // read once something was found.
            if(resultFinder.Status != PromptStatus.OK)
                throw new ArgumentException("could not detect any NSVWall Polyline!");

            using (var tr = doc.Database.TransactionManager.StartTransaction())
            {
                foreach (var item in resultFinder.Value.GetObjectIds())
                {
                    Polyline polyline = tr.GetObject(item, OpenMode.ForRead) as Polyline;
                    // The clone is not in the database, so it stays usable after the transaction
                    // is disposed. Returning from inside the using block disposes the transaction
                    // without committing it, which is harmless because objects were only opened
                    // for reading.
                    if (Check.IsPointInside(Utilities.ToRegion(polyline), pickedPoint))
                        return (Polyline)polyline.Clone();
                }

                // Commit is reached only when no polyline contained the point.
                tr.Commit();
            }

            throw new ArgumentException("could not detect any NSVWall Polyline!");
        }
    }
}
