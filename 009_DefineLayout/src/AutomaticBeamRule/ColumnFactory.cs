/*
 * Styles polylines supplied by the caller as columns and adds them to the active drawing's current
 * space in one transaction. Each gets the column layer, transparency 70, ByLayer color and a width
 * that depends on the unit system, then is appended and tagged with xdata that marks it as a
 * column obstruction.
 */
using System.Collections.Generic;

using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.DatabaseServices;
using NSVLibUtils;
using PelnoFen.Enums;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace AutomaticBeamRule
{
    public static class ColumnFactory
    {
        public static void CreateColumns(params Polyline[] columnPolylines)
        {
            Database db = Application.DocumentManager.MdiActiveDocument.Database;
            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                BlockTableRecord currentSpace = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;
                foreach (Polyline column in columnPolylines)
                {
                    column.Layer = NSVLayers.Column.ToString();
                    column.Transparency = new Transparency(70);
                    column.ColorIndex = 256;
                    // Width is 13 when the layout unit is metric and 6 otherwise.
                    column.ConstantWidth = DefineLayout.InputData.Unit == Unit.Metric ? 13 : 6;
                    Dictionary<string, string> xdata = new Dictionary<string, string>()
                    {
                        { "type", ObstructionType.Column.ToString() }
                    };
                    // Xdata is set only after the polyline has been added to the space and
                    // registered with the transaction.
                    currentSpace.AppendEntity(column);
                    tr.AddNewlyCreatedDBObject(column, true);
                    XDataUtil.SetXdata(tr, column, "BeamRuleApp", xdata);
                }
                tr.Commit();
            }
        }
    }
}
