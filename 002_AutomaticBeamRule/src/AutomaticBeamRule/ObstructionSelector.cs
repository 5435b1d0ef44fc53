/*
 * Loads obstructions already present in the drawing into the shared Obstructions store.
 * SelectExistingObstructions opens one OpenCloseTransaction and passes it to the wall, beam and
 * column readers, which find polylines with SelectAll and read them through that transaction.
 * Walls are matched by layer only, while beams and columns go through SelectObjects, which also
 * requires extended data registered to BeamRuleApp. The readers differ on an empty result:
 * SelectWalls returns an empty list, while SelectBeams and SelectColumns return null.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using AutomaticBeamRule.Models;
using PelnoFen.Enums;

namespace AutomaticBeamRule
{
    public class ObstructionSelector
    {
        public static void SelectExistingObstructions()
        {
            // The transaction is only used to open entities for read, and it is disposed without
            // Commit.
            using (OpenCloseTransaction tr = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartOpenCloseTransaction())
            {
                Obstructions obs = Obstructions.GetInstance();
                var walls = SelectWalls(tr).ToArray();
                obs.AddWalls(walls);
                var beams = SelectBeams(tr);
                obs.AddBeams(beams);
                var columns = SelectColumns(tr);
                obs.AddColumns(columns);
            }
        }

        public static ObjectIdCollection SelectObjects(string layer)
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            Editor ed = doc.Editor;

            TypedValue[] filter =
            [
                new TypedValue((int)DxfCode.Start, "LWPOLYLINE"),  // Sadece polyline nesneleri
                new TypedValue((int)DxfCode.LayerName, layer),    // Belirli layer
                new TypedValue((int)DxfCode.ExtendedDataRegAppName, "BeamRuleApp")
            ];
            SelectionFilter selFilter = new SelectionFilter(filter);
            // SelectAll searches the whole drawing without prompting; when nothing matches its
            // status is not OK, and the method returns null rather than an empty collection.
            PromptSelectionResult psr = ed.SelectAll(selFilter);

            // İşlem başarısızsa çık
            return psr.Status != PromptStatus.OK ? null : new ObjectIdCollection(psr.Value.GetObjectIds());
        }
        private static List<Beam> SelectBeams(Transaction tr) //Method of select beams
        {
            ObjectIdCollection objectIds;
            var layer = NSVLayers.Beam.ToString();
            objectIds = SelectObjects(layer);
            if (objectIds is null)
            {
                return null;
            }
            List<Polyline> beams = [];
            foreach (ObjectId id in objectIds)
            {
                // The filter only admits LWPOLYLINE entities, which open as Polyline, so the
                // as-cast yields a polyline for each id.
                beams.Add(tr.GetObject(id, OpenMode.ForRead) as Polyline);
            }

            return BeamFactory.CreateBeams(null, null, beams.ToArray());
        }

        private static List<Wall> SelectWalls(Transaction tr)//Method of selecting Walls
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            // Unlike SelectObjects, this filter has no extended data condition, so every
            // lightweight polyline on the wall layer becomes a Wall.
            TypedValue[] filter =
            [
                new TypedValue((int)DxfCode.Start, "LWPOLYLINE"),
                new TypedValue((int)DxfCode.LayerName, BRAVOTRALayers.BRAVOTRAWall.ToString()),

            ];
            SelectionFilter selFilter = new SelectionFilter(filter);
            PromptSelectionResult psr = doc.Editor.SelectAll(selFilter);

            List<Wall> wallPolylines = [];
            if (psr.Status == PromptStatus.OK)
            {
                ObjectIdCollection ids = new ObjectIdCollection(psr.Value.GetObjectIds());
                foreach (ObjectId id in ids)
                {
                    Polyline wall = tr.GetObject(id, OpenMode.ForRead) as Polyline;
                    wallPolylines.Add(new Wall(wall));
                }
            }

            return wallPolylines;
        }

        private static List<Column> SelectColumns(Transaction tr)//Method of selecting columns
        {
            var layer = NSVLayers.Column.ToString();
            var objectIds = SelectObjects(layer);

            // Finding no matching columns gives null, which is passed on to AddColumns as is.
            if (objectIds is null)
                return null;

            List<Polyline> columns = [];

            foreach (ObjectId id in objectIds)
            {
                columns.Add(tr.GetObject(id, OpenMode.ForRead) as Polyline);
            }

            return ColumnFactory.CreateColumns(columns.ToArray());
        }
    }
}
