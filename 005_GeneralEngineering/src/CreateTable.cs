/*
 * Builds an AutoCAD table entity from an NSVTable and appends it to the current space on its own
 * layer. The table starts with a title row and a header row, and InsertRow then grows it one row
 * at a time. Text sizes are measured with throwaway MText objects so that rows and columns fit
 * their contents. After all rows are in, every row is reset to twice the text height and each
 * column is resized to its widest measured cell. Most steps open their own short transaction on
 * the active document.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using NSVLibUtils;
using System;
using System.Collections.Generic;
using System.Drawing;
using GeneralEngineering.TableShit;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.EditorInput;

namespace GeneralEngineering
{
    internal class InsertTable
    {
        /// <summary>
        /// Holds the table entity after the constructor has added it to the current space and
        /// committed it.
        /// </summary>
        public Table Table;
        public InsertTable(NSVTable table, double txtHeight)
        {
            Table = FillandInsertTableOnScreen(table, txtHeight);
        }

        /// <summary>
        /// Asks the text height of the table; 0 when the user gives none, which callers take as a cancel.
        /// </summary>
        public static double GetTextHeight()
        {
            Editor ed = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor;
            // Zero and negative input are refused at the prompt, so the 0 returned on cancel
            // cannot be confused with a real height.
            PromptDoubleResult result = ed.GetDouble(new PromptDoubleOptions("\nEnter the text height of the table: ") { AllowZero = false, AllowNegative = false });
            return result.Status == PromptStatus.OK ? result.Value : 0;
        }

        /// <summary>
        /// Measures a string as it would render in the Standard text style at the given height. It
        /// fills an MText that is never added to the drawing and reads its actual extents. It
        /// relies on a style named Standard existing.
        /// </summary>
        private SizeF CalculateMtextWidth(string name, double txtHeight)
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            double mtextWidth = 0;
            double mTextHeight = 0;
            using (var transaction = doc.Database.TransactionManager.StartTransaction())
            {
                TextStyleTable textStyleTable = (TextStyleTable)transaction.GetObject(doc.Database.TextStyleTableId, OpenMode.ForWrite);
                TextStyleTableRecord textStyleTableRecord = (TextStyleTableRecord)transaction.GetObject(textStyleTable["Standard"], OpenMode.ForWrite);

                MText mtext = new MText()
                {
                    TextStyleId = textStyleTableRecord.ObjectId,
                };
                mtext.SetDatabaseDefaults();

                mtext.Height = txtHeight;
                // The \H code also forces the height inside the content itself. For height 2.5 and
                // the name Pipe, the content is \H2.5;Pipe.
                mtext.Contents = "\\H" + txtHeight.ToString() + ";" + name;
                var width = mtext.Width;
                mtextWidth = mtext.ActualWidth;
                mTextHeight = mtext.ActualHeight;
                mtext.Dispose();
                transaction.Commit();
            }
            return new SizeF((float)mtextWidth, (float)mTextHeight);
        }

        private Table FillandInsertTableOnScreen(NSVTable table, double txtHeight)
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            using (var transaction = doc.TransactionManager.StartTransaction())
            {
                Table autoCadTable = new Table();
                autoCadTable.TableStyle = doc.Database.Tablestyle;
                // The table starts with two rows: row 0 holds the table name and row 1 the column
                // titles, so data rows begin at index 2.
                autoCadTable.SetSize(2, table.ColumnTitles.Count);
                autoCadTable.Layer = AssignLayer();

                InsertHeaders(autoCadTable, table.TableName, txtHeight, table.ColumnTitles);

                foreach (var row in table.Rows)
                {
                    InsertRow(autoCadTable, table.ColumnTitles, row, txtHeight);
                }
                foreach (Autodesk.AutoCAD.DatabaseServices.Row item in autoCadTable.Rows)
                {
                    // This runs after all rows are inserted and replaces the heights InsertRow
                    // set, so every row ends up exactly twice the text height.
                    item.Height = txtHeight * 2;
                }
                autoCadTable.Cells.Alignment = CellAlignment.MiddleCenter;
                // Each column is resized to the widest measured text among all its cells,
                // including the title and header rows. This replaces the widths set by
                // InsertHeaders and InsertRow, and no margin factor is applied here.
                for (int j = 0; j < autoCadTable.Columns.Count; j++)
                {
                    var width = double.MinValue;
                    for (int i = 0; i < autoCadTable.Rows.Count; i++)
                    {
                        var rr = autoCadTable.Cells[i, j].TextString;
                        SizeF size = CalculateMtextWidth(rr, txtHeight);
                        if (size.Width > width)
                        {
                            width = size.Width;
                        }
                    }
                    autoCadTable.Columns[j].Width = width;
                }

                // The table is added to the database only here, once it is fully sized, and the
                // commit makes it part of the drawing.
                BlockTableRecord curSpace = (BlockTableRecord)transaction.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForWrite);
                curSpace.AppendEntity(autoCadTable);
                transaction.AddNewlyCreatedDBObject(autoCadTable, true);
                transaction.Commit();
                return autoCadTable;
            }
        }

        /// <summary>
        /// Appends one row at the bottom and fills it from a dictionary keyed by column title.
        /// Every key must appear in tableColumnTitles, because its index there picks the cell's
        /// column.
        /// </summary>
        private void InsertRow(Table table, List<string> tableColumnTitles, Dictionary<string, string> newRow, double txtHeight)
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            var lastRowCount = table.Rows.Count;
            table.SetSize(lastRowCount + 1, table.Columns.Count);
            foreach (var rowAbleColumn in newRow.Keys)
            {
                // Values have the form TYPE|value; rrr[0] is the type tag and rrr[1] is the text
                // or block name.
                var rrr = newRow[rowAbleColumn].Split('|');
                var currRow = tableColumnTitles.IndexOf(rowAbleColumn);
                if (rrr[0] == "BLK")
                {
                    using (Transaction trans = db.TransactionManager.StartTransaction())
                    {
                        BlockTable bt = trans.GetObject(db.BlockTableId, OpenMode.ForRead) as BlockTable;

                        // A block name not defined in the drawing leaves the cell empty but still
                        // sets the row height.
                        if (bt.Has(rrr[1]))
                        {

                            table.Cells[lastRowCount, currRow].BlockTableRecordId = bt[rrr[1]];

                        }
                        table.Rows[lastRowCount].Height = txtHeight * 1.5;
                        trans.Commit();
                    }
                }
                else
                {
                    SizeF size = CalculateMtextWidth(rrr[1], txtHeight);

                    table.Cells[lastRowCount, currRow].TextString = rrr[1];
                    table.Cells[lastRowCount, currRow].TextHeight = txtHeight;
                    table.Cells[lastRowCount, currRow].Alignment = CellAlignment.MiddleCenter;
                    // Row height and column width only grow, to 1.2 times the measured text. A
                    // value measuring 10 wide makes the column at least 12 wide.
                    if (table.Rows[lastRowCount].Height < size.Height * 1.2)
                    {
                        table.Rows[lastRowCount].Height = size.Height * 1.2;
                    }
                    if (table.Columns[currRow].Width < size.Width * 1.2)
                    {
                        table.Columns[currRow].Width = size.Width * 1.2;
                    }

                }
            }
        }

        private void InsertBlockAttributesIntoTable(Table table, Dictionary<string, string> blkNameWithCount, double txtHeight, BlockTable bt)
        {
        }

        public static string GetAttributeValue(BlockReference br, string tag)
        {
            var doc = br.Database;
            return null;
        }

        private void InsertBlockCountIntoTable(Table table, Dictionary<string, string> blkNameWithCount, double txtHeight)
        {
        }

        private void InsertBlockIntoTable(Table table, double txtHeight, Dictionary<string, string> blkNameWithCount, BlockTable bt)
        {
            int i = 2;
            foreach (var blk in blkNameWithCount.Keys)
            {
                if (bt.Has(blk))
                {
                    table.SetBlockTableRecordId(i, 0, bt[blk], true);
                    table.Rows[i].Height = txtHeight * 1.5;
                }
                ((CellRange)table.Cells[i, 0]).Alignment = CellAlignment.MiddleCenter;
                i++;
            }
        }

        private void InsertBlockNamesIntoTable(Table table, Dictionary<string, string> blkNameWithCount, double txtHeight)
        {
            double maxWidth = double.MinValue;
            double maxHeight = double.MinValue;
            int i = 2;
            foreach (var blkName in blkNameWithCount.Keys)
            {
                string textt = " " + blkName;
                SizeF size = CalculateMtextWidth(textt, txtHeight);
                table.Cells[i, 1].TextString = "\\H" + txtHeight.ToString() + ";" + textt;
                ((CellRange)table.Cells[i, 1]).Alignment = CellAlignment.MiddleCenter;
                if (size.Width > maxWidth)
                {
                    maxWidth = size.Width;
                }
                if (size.Width > maxHeight)
                {
                    maxHeight = size.Height;
                }
                table.Rows[i].Height = size.Height * 1.5;
                i++;
            }
            if (maxWidth * 1.2 > table.Columns[1].Width)
            {
                table.Columns[1].Width = maxWidth * 1.5;
            }
        }

        private void InsertHeaders(Table table, string tableName, double txtHeight, List<string> colTitles)
        {
            // The table name goes into the first cell of row 0, the title row.
            table.Cells[0, 0].TextString = "\\H" + txtHeight.ToString() + ";" + tableName;
            for (int i = 0; i < colTitles.Count; i++)
            {
                table.Cells[1, i].TextString = $"\\H{txtHeight};" + colTitles[i];
                // Each column starts 1.5 times as wide as its title. FillandInsertTableOnScreen
                // later replaces this width with the widest measured cell.
                table.Columns[i].Width = CalculateMtextWidth(colTitles[i], txtHeight).Width * 1.5;
                table.Cells[1, i].TextHeight = txtHeight;
                table.Cells[1, i].Alignment = CellAlignment.MiddleCenter;
            }
        }

        /// <summary>
        /// Ensures the "VELRIVIO" layer exists and returns its name so the table is drawn on it; an
        /// existing layer is reused untouched.
        /// </summary>
        private string AssignLayer()
        {
            // A record is built up front only to carry the name. It is added to the layer table
            // only when no layer of that name exists.
            LayerTableRecord newLayer = new LayerTableRecord();
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            using (var transaction = doc.Database.TransactionManager.StartTransaction())
            {
                LayerTable layerTable = (LayerTable)transaction.GetObject(doc.Database.LayerTableId, OpenMode.ForWrite);
                newLayer.Name = "VELRIVIO";
                if (!layerTable.Has(newLayer.Name))
                {
                    layerTable.Add(newLayer);
                    transaction.AddNewlyCreatedDBObject(newLayer, true);
                }
                transaction.Commit();
                return newLayer.Name;
            }
        }
    }
}
