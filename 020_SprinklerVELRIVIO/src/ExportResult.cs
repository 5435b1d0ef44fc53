/*
 * Asks the user how to export the given block ids, then sends them to a table drawn in the
 * drawing, to a form, or to both. All the work happens in the constructor and the object keeps no
 * state. Cancelling the prompt ends it with no export.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using System;
using System.Windows.Forms;

namespace SprinklerVELRIVIO
{
    public class ExportResult
    {
        public ExportResult(Document doc, ObjectIdCollection nsvBlkobjectIds)
        {
            try
            {
                Enums.ExportType exportType = ChooseExportType(doc);
                if (exportType == Enums.ExportType.None)
                {
                    return;
                }

                switch (exportType)
                {
                    case Enums.ExportType.InCAD:
                        InsertTable insTbl = new InsertTable(doc, nsvBlkobjectIds);
                        break;
                    case Enums.ExportType.Form:
                        FormTable tableForm = new FormTable(nsvBlkobjectIds);
                        tableForm.Show();
                        break;
                    // Both builds the drawing table first, then opens the form on the same ids.
                    case Enums.ExportType.Both:
                        InsertTable insTbl1 = new InsertTable(doc, nsvBlkobjectIds);
                        FormTable tableForm1 = new FormTable(nsvBlkobjectIds);
                        tableForm1.Show();
                        break;
                    default:
                        break;
                }
            }
            catch (Exception e)
            {
                throw;
            }
        }

        /// <summary>
        /// Maps the picked keyword to an export kind; any prompt status other than OK, such as a
        /// cancel, gives None.
        /// </summary>
        private Enums.ExportType ChooseExportType(Document doc)
        {
            try
            {
                // Each keyword is the first word of the name it shows, which is what comes back in
                // StringResult: the cases below are "Table", "Insert" and "Both".
                PromptKeywordOptions kwOpt = new PromptKeywordOptions("Which way do you want to export?");
                kwOpt.Keywords.Add("Table", "Table", "Table on CAD");
                kwOpt.Keywords.Add("Insert", "Insert", "Insert To Form");
                // Added with one argument, the same string serves as the global name, the local
                // name and the displayed text.
                kwOpt.Keywords.Add("Both");

                PromptResult getKeyResult = doc.Editor.GetKeywords(kwOpt);
                if (getKeyResult.Status != PromptStatus.OK) return Enums.ExportType.None;

                switch (getKeyResult.StringResult)
                {
                    case "Table":
                        return Enums.ExportType.InCAD;

                    case "Insert":
                        return Enums.ExportType.Form;

                    case "Both":
                        return Enums.ExportType.Both;

                    // Any other keyword string falls back to the drawing table.
                    default:
                        return Enums.ExportType.InCAD;
                }
            }
            catch (Exception e)
            {
                throw;
            }
        }
    }
}
