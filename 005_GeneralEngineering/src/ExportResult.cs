/*
 * Decides, after asking the user, whether a finished NSVTable is drawn as a table in the drawing,
 * shown in a form, or both. ChooseExportType supplies the choice that CreateTable dispatches on.
 */
using GeneralEngineering.TableShit;
using NSVLibUtils;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using SprinklerVELRIVIO.Enums;

namespace GeneralEngineering
{
    internal class ExportResult
    {
        /// <summary>
        /// Returns the form only for Form and Both; InCAD and any other value return null, so
        /// callers must check the result before using it. The text height matters only when a
        /// drawing table is inserted.
        /// </summary>
        public static FormTable CreateTable(NSVTable table, ExportType exportType, double txtHeight)
        {
            switch (exportType)
            {
                case ExportType.InCAD:
                    new InsertTable(table, txtHeight);
                    break;
                case ExportType.Form:
                    return new FormTable(table);
                case ExportType.Both:
                    new InsertTable(table, txtHeight);
                    return new FormTable(table);
                default:
                    break;
            }
            return null;
        }

        public static ExportType ChooseExportType()
        {
            var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            PromptKeywordOptions se = new PromptKeywordOptions("Which way do you want to export?");
            se.Keywords.Add("Table", "Table", "Table on CAD");
            se.Keywords.Add("Insert", "Insert", "Insert To Form");
            se.Keywords.Add("Both");

            var prin = doc.Editor.GetKeywords(se);

            // Cancelling the prompt raises an exception instead of choosing a default.
            if (prin.Status != PromptStatus.OK)
                throw new System.Exception("PromptKeywordOptions Failed");

            // Each keyword is the first word of the name it shows, so "Table on CAD" comes back as
            // "Table" and "Insert To Form" as "Insert".
            switch (prin.StringResult)
            {
                case "Table":
                    return ExportType.InCAD;
                case "Insert":
                    return ExportType.Form;
                case "Both":
                    return ExportType.Both;
                default:
                    // Any other keyword falls back to inserting the table in the drawing.
                    return ExportType.InCAD;
            }
        }
    }
}
