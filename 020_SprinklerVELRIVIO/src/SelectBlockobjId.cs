/*
 * Collects the object ids of sprinkler block references lying fully inside a two-point window. The
 * constructor runs the selection at once and stores the result in BlkobjectIds, so the collection
 * reflects the drawing at construction time. The selection filters on the NSV and user sprinkler
 * block names plus two temporary sprinkler names. It zooms the view to the window before
 * selecting, then zooms to the window returned by ScreenSizeUtils.GetScreenCoordinate, which is
 * read before the first zoom.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using System.Collections.Generic;

namespace SprinklerVELRIVIO
{
    public class SelectBlockobjId
    {
        public ObjectIdCollection BlkobjectIds = new ObjectIdCollection();

        private Document _doc;
        private Database _db;
        private Editor _ed;
        private Point3dCollection _windowPoint;

        public SelectBlockobjId(Document doc, Point3dCollection windowPoint)
        {

            _doc = doc;
            _db = doc.Database;
            _ed = doc.Editor;
            _windowPoint = windowPoint;
            BlkobjectIds = CreateBlkObjIDCollection(_windowPoint);
        }

        private ObjectIdCollection CreateBlkObjIDCollection(Point3dCollection windowPoint)
        {

            ObjectIdCollection objIDs = new ObjectIdCollection();

            SelectionSet ss = CreateSelectionSet(windowPoint);
            // A null selection set, returned when nothing matched or the prompt failed, leaves the
            // returned collection empty rather than null.
            if (ss != null)
            {
                foreach (ObjectId objId in ss.GetObjectIds())
                {
                    objIDs.Add(objId);
                }

            }
            return objIDs;
        }

        private SelectionSet CreateSelectionSet(Point3dCollection windowPoint)
        {
            using (OpenCloseTransaction tr = _db.TransactionManager.StartOpenCloseTransaction())
            {
                List<string> blockNameList = NSVLibUtils.BlockDefs.GetNSVSprinklerBlocks();

                blockNameList.AddRange(NSVLibUtils.BlockDefs.GetUserSprinklerBlocks());
                blockNameList.Add("NSVPENDENTTEMPSPRINKLER");
                blockNameList.Add("NSVSIDETEMPSPRINKLER");
                // The block name filter accepts a comma-separated list, so a reference to any of
                // the listed blocks matches.
                string blkNames = string.Join(",", blockNameList);
                SelectionFilter filter =
           new SelectionFilter(new TypedValue[] 
           { new TypedValue((int)DxfCode.BlockName, blkNames)});

                Point3dCollection windowPointColl = NSVLibUtils.ScreenSizeUtils.GetScreenCoordinate(_doc);

                // Only the first two points are read, as opposite window corners; a collection
                // with fewer than two points throws here.
                Point3d startpt = windowPoint[0];
                Point3d endpt = windowPoint[1];
                dynamic app = Application.AcadApplication;

                // ZoomWindow on the COM application object takes plain double arrays rather than
                // Point3d, with Z forced to 0.
                double[] startpt1 = new[] { startpt.X, startpt.Y, 0 };
                double[] endpt1 = new[] { endpt.X, endpt.Y, 0 };

                // zoom into window before select.
                app.ZoomWindow(startpt1, endpt1);
                PromptSelectionResult selRes = _ed.SelectWindow(startpt, endpt, filter);
                startpt = windowPointColl[0];
                endpt = windowPointColl[1];
                startpt1 = new[] { startpt.X, startpt.Y, 0 };
                endpt1 = new[] { endpt.X, endpt.Y, 0 };
                app.ZoomWindow(startpt1, endpt1);
                tr.Commit();
                return selRes.Value;

            }
        }

        /// <summary>
        /// Sets the visibility of every entity in objIDs within one transaction, and queues a
        /// graphics flush so the change is redrawn.
        /// </summary>
        private void Show(ObjectIdCollection objIDs, bool condition)
        {
            using (Transaction tr = _db.TransactionManager.StartTransaction())
            {
                foreach (ObjectId objID in objIDs)
                {
                    Entity ent = tr.GetObject(objID, OpenMode.ForWrite) as Entity;
                    ent.Visible = condition;
                }

                _db.TransactionManager.QueueForGraphicsFlush();
                tr.Commit();
            }


        }
       
    }
}
