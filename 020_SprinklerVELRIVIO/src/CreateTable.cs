/*
 * Builds a summary table of block references and appends it to the current space, with one row per
 * distinct block name showing its symbol, name, count and attribute values. Text sizes are
 * measured by creating real MText entities in the drawing. Each one is recorded in _mTexts and
 * erased once the table is built, so the constructor's call order matters. Every fill step walks
 * the same id collection in the same order and skips names already seen, so row n means the same
 * block in every column.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using System;
using System.Collections.Generic;
using System.Drawing;

namespace SprinklerVELRIVIO
{
    public class CreateTable
    {
        public Table Table;
        private Document _doc;
        private Database _db;
        private Editor _ed;
        /// <summary>
        /// Ids of the temporary measuring MTexts; they stay in the current space until EraseMtexts
        /// runs.
        /// </summary>
        List<ObjectId> _mTexts = new List<ObjectId>();

        public CreateTable(Document doc, double txtHeight, ObjectIdCollection nsvBlkobjectIds)
        {
            _doc = doc;
            _db = doc.Database;
            _ed = doc.Editor;
            Table = FillandInsertTableOnScreen(txtHeight, nsvBlkobjectIds);
            // This runs after the build so that every measurement made during it is removed; if
            // the build throws, it is never reached and the measuring MTexts remain.
            EraseMtexts(_mTexts);
        }

        private void EraseMtexts(List<ObjectId> mTexts)
        {
            using (Transaction tr = _db.TransactionManager.StartTransaction())
            {
                BlockTable bt = tr.GetObject(_db.BlockTableId, OpenMode.ForRead) as BlockTable;

                foreach (ObjectId id in mTexts)
                {
                    DBObject dbObj = tr.GetObject(id, OpenMode.ForWrite);
                    dbObj.Erase();
                }
                tr.Commit();
            }
        }
        /// <summary>
        /// Measures a string by creating an MText for it in the current space and reading its
        /// actual rendered width and height; the entity is left in place and queued for erasing.
        /// </summary>
        private SizeF CalculateMtextWidth(string str, double txtHeight)
        {
            ObjectId mTextId = CreateMText(str, txtHeight);
            _mTexts.Add(mTextId);
            float width = 0;
            float height = 0;
            using (Transaction tr = _db.TransactionManager.StartTransaction())
            {
                MText mText = tr.GetObject(mTextId, OpenMode.ForWrite) as MText;
                float Width = (float)mText.Width;
                width = (float)mText.ActualWidth;
                float Height = (float)mText.Height;
                height = (float)mText.ActualHeight;
                Extents3d ext = mText.Bounds.GetValueOrDefault();
                float maxX = (float)ext.MaxPoint.X;
                float minX = (float)ext.MinPoint.X;
                tr.Commit();
            }
            return new SizeF(width, height);
        }
        /// <summary>
        /// Creates an MText in the current space using the Standard text style, which must exist in
        /// the drawing, and returns its id after committing.
        /// </summary>
        private ObjectId CreateMText(string name, double txtHeight)
        {
            using (Transaction tr = _db.TransactionManager.StartTransaction())
            {
                TextStyleTable textStyleTable = tr.GetObject(_db.TextStyleTableId, OpenMode.ForWrite) as TextStyleTable;

                TextStyleTableRecord textStyleTableRecord = tr.GetObject((ObjectId)textStyleTable["Standard"], OpenMode.ForWrite) as TextStyleTableRecord;

                MText mText = new MText();
                mText.TextStyleId = textStyleTableRecord.ObjectId;
                mText.SetDatabaseDefaults();
                mText.Height = txtHeight;
                // For txtHeight 2.5 and name Symbol, the contents become \H2.5;Symbol, which sets
                // the rendered height inline as well as through the Height property.
                mText.Contents = ("\\H" + txtHeight.ToString() + ";" + name);
                BlockTable bt = tr.GetObject(_db.BlockTableId, OpenMode.ForRead) as BlockTable;
                BlockTableRecord btr = tr.GetObject(_db.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;

                ObjectId mTextId = btr.AppendEntity(mText);
                tr.AddNewlyCreatedDBObject(mText, true);
                tr.Commit();
                return mTextId;
            }
        }

        /// <summary>
        /// Rows 0 and 1 hold the title and the column headers, and data rows start at 2. Widths and
        /// heights set while filling are all replaced later, by the uniform row height and the
        /// final measuring loop.
        /// </summary>
        private Table FillandInsertTableOnScreen(double txtHeight, ObjectIdCollection nsvBlkobjectIds)
        {
            using (Transaction tr = _db.TransactionManager.StartTransaction())
            {
                BlockTable bt = tr.GetObject(_db.BlockTableId, OpenMode.ForWrite) as BlockTable;

                Table table1 = new Table();
                table1.TableStyle = _db.Tablestyle;
                var (colCount, colTitles) = FindColumnCountandTitles();
                //collection of unique block names

                List<string> uniqueBlkName = new List<string>();
                // Names are kept in first-seen order, so references named A, B, A give [A, B];
                // this order fixes the data row each name gets.
                foreach (ObjectId obj in nsvBlkobjectIds)
                {
                    BlockReference blk = tr.GetObject(obj, OpenMode.ForRead) as BlockReference;
                    string blkName = blk.Name;
                    if (!uniqueBlkName.Contains(blkName))
                    {
                        uniqueBlkName.Add(blkName);
                    }
                }

                // The title list is fixed at nine entries, so this branch is always taken;
                // otherwise the table would be returned unappended and the transaction would abort
                // on disposal.
                if (colCount > 0 && colTitles.Count > 0)
                {
                    // row number should be plus 2 because of space for title
                    table1.SetSize(uniqueBlkName.Count + 2, colCount);
                    InsertHeaders(table1, txtHeight, colTitles);

                    //the block goes into the first column
                    //col 1 = block, 2 = blockName, 3 = quantity
                    InsertBlockIntoTable(table1, txtHeight, uniqueBlkName, bt, tr);
                    InsertBlockNamesIntoTable(table1, uniqueBlkName, txtHeight);

                    InsertBlockCountIntoTable(table1, nsvBlkobjectIds, txtHeight, tr);
                    InsertBlockAttributesIntoTable(table1, txtHeight, nsvBlkobjectIds, tr);

                    //should make all the row height the same
                    foreach (Row row in table1.Rows)
                    {
                        // This replaces every row height set by the fill steps, including those of
                        // the title and header rows.
                        row.Height = txtHeight * 2;
                    }
                    //should make all the cell alignment center
                    table1.Cells.Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleCenter;

                    
                    // Overwrites the column widths set by the fill steps. Each width becomes 1.2
                    // times the widest cell text in that column. TextString still holds the \H
                    // code, which the measuring MText takes as its height.
                    for (int col = 0; col < colCount; col++)
                    {
                        //get the max cell width and assign all the ceils with max width
                        double maxWidth = double.MinValue;
                        // The loop always covers at least the two header rows, so maxWidth gets a
                        // real width. With two distinct names, each column measures four cells,
                        // which is 36 measuring MTexts over nine columns. Column 0 also measures
                        // the title in row 0.
                        for (int row = 0; row < uniqueBlkName.Count + 2; row++)
                        {
                            string cellTxt = table1.Cells[row, col].TextString;
                            SizeF mTextSize = CalculateMtextWidth(cellTxt, txtHeight);
                            if (mTextSize.Width > maxWidth)
                            {
                                maxWidth = mTextSize.Width;
                            }
                        }
                        table1.Columns[col].Width = maxWidth * 1.2;
                    }

                    BlockTableRecord btr = tr.GetObject(_db.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;
                    btr.AppendEntity(table1);
                    tr.AddNewlyCreatedDBObject(table1, true);
                    tr.Commit();
                }


                return table1;
            }
        }

        /// <summary>
        /// Writes attribute values from the first reference of each block name into column 3 and
        /// up, in attribute collection order; later references with the same name are ignored.
        /// </summary>
        private void InsertBlockAttributesIntoTable(Table table, double txtHeight, ObjectIdCollection nsvBlkobjectIds, Transaction tr)
        {
            int row = 2;
            List<string> existingBlkName = new List<string>();
            foreach (ObjectId blkObjid in nsvBlkobjectIds)
            {
                BlockReference blkRef = tr.GetObject(blkObjid, OpenMode.ForRead) as BlockReference;

                if (!existingBlkName.Contains(blkRef.Name))
                {
                    existingBlkName.Add(blkRef.Name);
                    int col = 3;
                    foreach (ObjectId attRefId in blkRef.AttributeCollection)
                    {
                        AttributeReference attRef = (tr.GetObject(attRefId, OpenMode.ForRead) as AttributeReference);
                        // An empty value leaves its cell blank but still advances the column, so
                        // later attributes keep their positions.
                        if (attRef.TextString == string.Empty)
                        {
                            col++;
                            continue;
                        }
                        if (attRef != null)
                        {
                            table.Cells[row, col].TextString = $"\\H{txtHeight};{attRef.TextString}";
                            Column column = table.Columns[col];
                            SizeF cellSize = CalculateMtextWidth(attRef.TextString, txtHeight);
                            column.Width = cellSize.Width * 1.5;
                            table.Cells[row, col].TextHeight = txtHeight;
                            col++;
                        }
                    }
                    row++;
                }
            }
        }

        /// <summary>
        /// Returns the nine fixed titles and their count. Attribute columns get their titles by
        /// position only; nothing matches an attribute tag to a title.
        /// </summary>
        private (int count, List<string> name) FindColumnCountandTitles()
        {
            List<string> colTitles = new List<string>() { "Symbol", "Block Name", "Quantity", "Make", "Temperature", "Size", "K Factor", "Finish", "Response" };
            return ((colTitles.Count, colTitles));
        }

        /// <summary>
        /// Writes each distinct name's reference count into column 2, prefixed with a space:
        /// references named A, B, A give rows 2 and 3 the texts " 2" and " 1". Counting runs once
        /// per distinct name over the whole collection.
        /// </summary>
        private void InsertBlockCountIntoTable(Table table, ObjectIdCollection nsvBlkobjectIds, double txtHeight, Transaction tr)
        {
            int row = 2;
            Double maxWidth = double.MinValue;
            List<string> existingName = new List<string>();
            foreach (ObjectId objId in nsvBlkobjectIds)
            {
                BlockReference blkRef = tr.GetObject(objId, OpenMode.ForRead) as BlockReference;
                if (!existingName.Contains(blkRef.Name))
                {
                    existingName.Add(blkRef.Name);
                    int blkCount = CountBlocks.BlockCount(_doc, nsvBlkobjectIds, blkRef.Name);
                    string blkCountStr = " " + blkCount.ToString();
                    SizeF size = CalculateMtextWidth(blkCountStr, txtHeight);
                    if (size.Width > maxWidth)
                    {
                        maxWidth = size.Width;
                    }

                    // Unlike the other columns, the count text has no inline height code, so its
                    // size comes from TextHeight.
                    table.Cells[row, 2].TextString = blkCountStr;
                    table.Cells[row, 2].TextHeight = txtHeight;
                    table.Rows[row].Height = size.Height * 1.2;
                    table.Cells[row, 2].Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleCenter;
                    row++;
                }
            }
            // Here the column only grows; it never becomes narrower than its header width.
            if (maxWidth * 1.2 > table.Columns[2].Width)
            {
                table.Columns[2].Width = maxWidth * 1.2;
            }

        }

        /// <summary>
        /// Puts each name's block definition into column 0 of its row, fitted to the cell because
        /// of the last argument.
        /// </summary>
        private List<string> InsertBlockIntoTable(Table table, double txtHeight, List<string> uniqueBlkName, BlockTable bt, Transaction tr)
        {
            int row = 2;

            foreach (string name in uniqueBlkName)
            {
                if (bt.Has(name))
                {
                    table.SetBlockTableRecordId(row, 0, bt[name], true);
                    table.Rows[row].Height = txtHeight * 1.5;
                }
                // A name missing from the block table leaves the cell empty but still advances the
                // row, keeping rows aligned with the other columns.
                table.Cells[row, 0].Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleCenter;
                row++;
            }
            return uniqueBlkName;
        }

        /// <summary>
        /// Writes each name, prefixed with a space, into column 1. When 1.2 times the widest name
        /// exceeds the current width, the column becomes 1.5 times that name: with a header width
        /// of 30 and a widest name of 30, 36 &gt; 30, so the width becomes 45.
        /// </summary>
        private void InsertBlockNamesIntoTable(Table table, List<string> uniqueBlkName, double txtHeight)
        {
            double maxWidth = double.MinValue;
            double maxHeight = double.MinValue;
            int row = 2;
            foreach (string name in uniqueBlkName)
            {

                string nameStr = " " + name.ToString();
                SizeF size = CalculateMtextWidth(nameStr, txtHeight);

                table.Cells[row, 1].TextString = "\\H" + txtHeight.ToString() + ";" + nameStr;
                table.Cells[row, 1].Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleCenter;
                if (size.Width > maxWidth)
                {
                    maxWidth = size.Width;
                }
                if (size.Width > maxHeight)
                {
                    maxHeight = size.Height;
                }
                table.Rows[row].Height = size.Height * 1.5;
                row++;
            }
            if (maxWidth * 1.2 > table.Columns[1].Width)
            {
                table.Columns[1].Width = maxWidth * 1.5;
            }

        }

        /// <summary>
        /// Puts the title in row 0, column 0, and each column title into row 1, setting each
        /// column's width to 1.5 times its title's measured width.
        /// </summary>
        private void InsertHeaders(Table table, double txtHeight, List<string> colTitles)
        {
            table.Cells[0, 0].TextString = "\\H" + txtHeight.ToString() + ";List of Sprinklers";

            for (int i = 0; i < colTitles.Count; i++)
            {
                
                table.Cells[1, i].TextString = $"\\H{txtHeight};{colTitles[i]}";
                table.Columns[i].Width = CalculateMtextWidth(colTitles[i], txtHeight).Width * 1.5;
                table.Cells[1, i].TextHeight = txtHeight;
                table.Cells[1, i].Alignment = Autodesk.AutoCAD.DatabaseServices.CellAlignment.MiddleCenter;
            }
        }
    }
}
