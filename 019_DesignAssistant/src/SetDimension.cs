/*
 * Makes a named dimension style current in the active drawing and throws if the style does not
 * exist.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using System;

namespace Design_Assistant
{
    public class SetDimension
    {
        public static void SetDefaultDimension(string dimensionName)
        {                     
            Database db = Application.DocumentManager.MdiActiveDocument.Database;

            using (Transaction tr = db.TransactionManager.StartTransaction())
            {
                DimStyleTable dimensionTable = (DimStyleTable)tr.GetObject(db.DimStyleTableId, OpenMode.ForWrite);

                if (!dimensionTable.Has(dimensionName))
                {
                    // Throwing inside the using block disposes the transaction without committing
                    // it, so nothing changes.
                    throw new Exception("DIM STYLE NOT FOUND");
                }
                else
                {
                    // The current dimension style is set to the table entry's id and takes effect
                    // on commit.
                    db.Dimstyle = dimensionTable[dimensionName];
                }

                tr.Commit();
            }
        }
    }
}
