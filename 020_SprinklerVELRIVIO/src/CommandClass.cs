/*
 * Defines the NSLOM command as a fixed pipeline: initialize, let the user pick a rectangle,
 * collect block references in it, narrow them to the kept set, then hand that set to the export
 * step. The command stops quietly when a stage yields nothing or the user cancels. Only a search
 * that keeps no ids shows an alert. The export runs while one outer transaction is open, and that
 * transaction commits only after the export returns.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using NorbeDor;
using PelnoFen.Enums;

[assembly: CommandClass(typeof(SprinklerVELRIVIO.CommandClass))]

namespace SprinklerVELRIVIO
{
    public class CommandClass
    {
        [CommandMethod("NSLOM")]
        public void AppStart()
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;

            Autodesk.AutoCAD.DatabaseServices.Database db = doc.Database;
            Editor ed = doc.Editor;
 
            try
            {
                // Any exception from initialization ends the command silently, with no message to
                // the user.
                Initialize.INITIALIZE(AppsNames.VELRIVIO);
            }
            catch (System.Exception e)
            {
                return;
            }
            try
            {
                // Null means the user cancelled one of the two point prompts.
                Point3dCollection CornerPt = CornerPoints(doc);
                if (CornerPt == null)
                {
                    return;
                }
                SelectBlockobjId selectBlkObjectIds = new SelectBlockobjId(doc, CornerPt);
                if (selectBlkObjectIds.BlkobjectIds.Count == 0)
                {
                    ed.WriteMessage("\nNo block selected");
                    return;
                }
                ObjectIdCollection blkobjectIds = selectBlkObjectIds.BlkobjectIds;
                if (blkobjectIds == null)
                {
                    return;
                }
                // Transactions started by the search and the export nest inside this one; the
                // early return below disposes it uncommitted, which aborts it.
                using (Autodesk.AutoCAD.DatabaseServices.Transaction tr = db.TransactionManager.StartTransaction())
                {
                    // This constructor locks the document for the search and releases the lock.
                    FindNSVBlocks findNSVBlocks = new FindNSVBlocks(doc, blkobjectIds);

                    ObjectIdCollection nsvBlkobjectIds = findNSVBlocks.NSVSprinklerBlocksID;
                    if (nsvBlkobjectIds == null)
                    {
                        Autodesk.AutoCAD.ApplicationServices.Core.Application.ShowAlertDialog("NSV block not found in this map");
                        return;
                    }
                    // The constructor does all of the exporting, including the prompt for the
                    // export kind; the object is not used afterwards.
                    ExportResult exportResult = new ExportResult(doc, nsvBlkobjectIds);
                    tr.Commit();
                }
            }
            catch (System.Exception e)
            {
                // A bare throw rethrows with the original stack trace.
                throw;
            }
        }
        /// <summary>
        /// Returns the two opposite corners of a user-picked rectangle, first pick then second, or
        /// null if either prompt ends with any status other than OK.
        /// </summary>
        private Point3dCollection CornerPoints(Document doc)
        {
            Editor ed = doc.Editor;
            PromptPointOptions reviewPrOpt = new PromptPointOptions("Pick first corner of area you want to give VELRIVIO");
            PromptPointResult reviewPrResult = ed.GetPoint(reviewPrOpt);
            if (reviewPrResult.Status != PromptStatus.OK) return null;
            Point3d ptStart = reviewPrResult.Value;
            // GetCorner draws a rubber-band rectangle from the first point while the user picks
            // the second.
            PromptCornerOptions prCornerOpt = new PromptCornerOptions("pick second corner of area you want to give VELRIVIO", ptStart);
            PromptPointResult prCornerResult = ed.GetCorner(prCornerOpt);
            if (prCornerResult.Status != PromptStatus.OK) return null;
            Point3d ptEnd = prCornerResult.Value;
            Point3dCollection PCArea = new Point3dCollection();
            PCArea.Add(ptStart);
            PCArea.Add(ptEnd);
            return PCArea;
        }
    }
}
