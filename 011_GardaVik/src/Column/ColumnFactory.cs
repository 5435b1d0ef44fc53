/*
 * Writes column rectangles into the active drawing: each polyline gets the column layer, a
 * transparency, ByLayer colour, a unit-dependent width and an xdata tag marking it as a column
 * obstruction. All appends share one transaction, committed once after the loop.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Colors;
using PelnoFen.Enums;
using PelnoFen;
using NSVLibUtils;
using System.Collections.Generic;
using Autodesk.AutoCAD.Runtime;

namespace GardaVik.Column
{
    static class ColumnFactory
    {
        /// <summary>
        /// Create Columns
        /// </summary>
        /// <param name="unit"></param>
        /// <param name="columnPolylines"></param>
        internal static void CreateColumns(Unit unit, params Polyline[] columnPolylines)
        {
            Database _database = Application.DocumentManager.MdiActiveDocument.Database;
            using (Transaction tr = _database.TransactionManager.StartTransaction())
            {
                // CurrentSpaceId is whichever space is active, so columns land in paper space if
                // that is current.
                BlockTableRecord modelSpace = tr.GetObject(_database.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;

                foreach (Polyline item in columnPolylines)
                {
                    item.Layer = NSVLayers.Column.ToString();
                    item.Transparency = new Transparency(70);
                    // Colour index 256 is ByLayer, so the colour comes from the column layer.
                    item.ColorIndex = 256;
                    // A width of 13 is used for metre units and 6 for every other unit.
                    item.ConstantWidth = (unit == Unit.Meter) ? 13 : 6;
                    Dictionary<string, string> xdata = new Dictionary<string, string> { { "type", Enums.ObstructionType.Column.ToString() } };
                    modelSpace.AppendEntity(item);
                    tr.AddNewlyCreatedDBObject(item, true);
                    // The xdata is written after the entity is added to the database and the
                    // transaction, under the application name "BeamRuleApp".
                    NSVLibUtils.XDataUtil.SetXdata(tr, item, "BeamRuleApp", xdata);

                }

                tr.Commit();
            }
        }
    }
}
