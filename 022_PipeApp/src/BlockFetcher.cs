/*
 * Finds a block definition by name in the active drawing, importing it from the configured drawing
 * file if it is absent. It returns a new, unpositioned reference at the origin that is not yet
 * added to any space.
 */
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using NSVLibUtils;

namespace PipeApp
{
    internal class BlockFetcher
    {
        internal static BlockReference FetchBlock(string blockName)
        {
            string dwgPath = Config.DBAdress;

            var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;

            ObjectId blkref;

            using (var tr = db.TransactionManager.StartTransaction())
            {
                var blockTable = tr.GetObject(db.BlockTableId, OpenMode.ForRead) as BlockTable;
                // The definition is imported only when the name is missing, so an existing local
                // definition takes precedence over the external file.
                if (!blockTable.Has(blockName))
                {
                    blkref = DatabaseUtils.ImporBlockDefFromSidedb(blockName, dwgPath);
                }
                else
                {
                    blkref = blockTable[blockName];
                }

                tr.Commit();
            }

            return new BlockReference(Point3d.Origin, blkref);

        }
    }
}
