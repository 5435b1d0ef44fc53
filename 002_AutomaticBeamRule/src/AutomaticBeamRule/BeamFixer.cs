using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using NSVLibUtils;

namespace AutomaticBeamRule
{
    public class BeamFixer
    {
        /// <summary>
        /// Restores ConstantWidth from the stored "width" on every tagged polyline whose "type" names a
        /// beam (StandardBeam, WideBeam, BeamOverWall), e.g. after the drawn width was changed by hand.
        /// </summary>
        public static void FixVisualWidth(Document doc)
        {
            string app = "BeamRuleApp";
            using (Transaction tr = doc.Database.TransactionManager.StartTransaction())
            {
                // Filtering on the xdata app name limits the selection to polylines that carry
                // "BeamRuleApp" data.
                var filter = new SelectionFilter(new[]
                {
                    new TypedValue((int)DxfCode.Start, "LWPOLYLINE"),
                    new TypedValue(1001, app) // Look for the specific Xdata App Name you used
                });

                var result = doc.Editor.SelectAll(filter);
                // Returns before the transaction is committed when nothing matches.
                if (result.Status != PromptStatus.OK || result.Value.Count == 0) return;

                foreach (SelectedObject obj in result.Value)
                {
                    if (obj is null) continue;
                    if (tr.GetObject(obj.ObjectId, OpenMode.ForRead) is not Polyline pl || pl == null) 
                        continue;

                    try
                    {
                        // Polylines tagged with any other type are left unchanged.
                        if (!XDataUtil.ReadXData(tr, pl.ObjectId, app, "type").Contains("Beam")) continue;
                        if (double.TryParse(XDataUtil.ReadXData(tr, pl.ObjectId, app, "width"), out double width))
                        {
                            // Re-open for write to set the visual constant width
                            if (!pl.IsWriteEnabled) pl.UpgradeOpen();
                            pl.ConstantWidth = width;
                        }
                    }
                    catch { }
                }
                tr.Commit();
            }
        }
    }
}
