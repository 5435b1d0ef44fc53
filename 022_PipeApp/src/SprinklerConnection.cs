/*
 * Builds a sprinkler drop block at an insertion point found from a picked point and the first
 * pipe, and hands the block out only when an existing sprinkler block covers that point. The
 * constructor fetches the block, puts it on layer NSVConnections and positions it. GetBlock then
 * runs ValidateInsertionPoint. That method crossing-selects known sprinkler blocks in a window
 * taken from the screen and checks whether any of them contains the insertion point.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using NSVLibUtils;
using System.Collections.Generic;

using Acad = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using AcSelect = Autodesk.AutoCAD.EditorInput.SelectionFilter;
using ApplicationServices = Autodesk.AutoCAD.ApplicationServices;
using DatabaseServices = Autodesk.AutoCAD.DatabaseServices;
using EditorInput = Autodesk.AutoCAD.EditorInput;
using Geometry = Autodesk.AutoCAD.Geometry;
using System.Linq;
using PelnoFen;

namespace PipeApp
{
  class SprinklerConnection : ElbowBase
  {
    public SprinklerConnection(Point3d pickedPoint, List<IPipe> pipeList)
    {
      // pipeList must hold at least one pipe, and only its first entry is used.
      _insertionPoint = FindInsertionPoint(pickedPoint, pipeList[0]);
      Blk = BlockFetcher.FetchBlock("Sprig_Drop_FH");
      Blk.Layer = "NSVConnections";
      Blk.Position = _insertionPoint;
    }
    public override BlockReference? GetBlock()
    {
      var valid = ValidateInsertionPoint();
      if (valid is true) return Blk;
      return null;
    }
    bool ValidateInsertionPoint()
    {
      ApplicationServices.Document doc = Acad.DocumentManager.MdiActiveDocument;
      EditorInput.Editor ed = doc.Editor;
      var toleranceRectangle = ScreenSizeUtils.GetScreenCoordinate(doc);
      var blkList = BlockDefs.GetUserSprinklerBlocks().Concat(BlockDefs.GetNSVSprinklerBlocks());
      // Joins the block names with commas, because the BlockName filter value accepts a
      // comma-separated list of names.
      var filterString = string.Join(",", blkList);
      AcSelect filter = new AcSelect(new DatabaseServices.TypedValue[] { new DatabaseServices.TypedValue((int)DatabaseServices.DxfCode.BlockName, filterString)});
      EditorInput.PromptSelectionResult selRes = ed.SelectCrossingWindow(toleranceRectangle[0], toleranceRectangle[1], filter);
      // Any status other than OK, including an empty selection, counts as not valid.
      if (selRes.Status != EditorInput.PromptStatus.OK) return false;
      using DatabaseServices.Transaction tr = doc.Database.TransactionManager.StartTransaction();
      {
        foreach (DatabaseServices.ObjectId objId in selRes.Value.GetObjectIds())
        {
          // An invalid id stops the scan with false, and later ids are not checked.
          if (!objId.IsValid)
          {
            tr.Commit();
            return false;
          }
          var brf = tr.GetObject(objId, DatabaseServices.OpenMode.ForWrite) as DatabaseServices.BlockReference;
          // The first block containing the insertion point ends the scan with true.
          if (Check.IsPointInBlockRef(brf, _insertionPoint) is true)
          {
            tr.Commit();
            return true;
          }
        }
        tr.Commit();
      }
      return false;
    }

  }
}
