/*
 * Turns selected drawing objects into rows for a schedule table. Block references are grouped by
 * true name with a count, and lines are grouped by material and diameter with a summed length.
 * Each row is a dictionary from column title to a string of the form TYPE|value, where the type is
 * STR, BLK, INT or DOUBLE. InsertRow later splits that string on the bar to decide whether a cell
 * gets text or a block symbol.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using GeneralEngineering.TableShit;
using NSVLibUtils;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;

namespace GeneralEngineering
{
    public class CountBlocks
    {
        public static List<Dictionary<string, string>> GetBlocksTable(IEnumerable<BlockReference> allBlocks)
        {
            var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            var result = new List<Dictionary<string, string>>();
            foreach (var blk in allBlocks)
            {
                var d = new Dictionary<string, string>();
                var blkName = blk.TrueName();
                // References are deduplicated by true name, so the first reference seen for a name
                // supplies its row's symbol and attributes. For references A, A and B the result
                // has two rows: A with quantity 2 and B with quantity 1.
                if (result.Any(item => item["Block Name"] == "STR|" + blkName))
                {
                    continue;
                }
                int blkCount = allBlocks.Count(item => item.TrueName() == blkName);
                d.Add("Block Name", "STR|" + blkName);
                // The symbol uses the reference's own Name, which can differ from the true name
                // for a dynamic block.
                d.Add("Symbol", "BLK|" + blk.Name);
                d.Add("Quantity", $"INT|{blkCount}");
                var attributes = NSVLibUtils.AttributeUtils.GetBlockRefAttribute(blk.ObjectId);
                foreach (var keyValuePair in attributes)
                {
                    // Dictionary.Add throws if an attribute tag matches a column already added to
                    // this row.
                    d.Add(keyValuePair.Key, "STR|" + keyValuePair.Value);
                }
                result.Add(d);
            }

            return result;
        }

        public static List<Dictionary<string, string>> GetPipeTable(IEnumerable<Line> allPipes)
        {
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            var blkNameWithLength = new Dictionary<string, double>();
            using (Transaction tr = doc.Database.TransactionManager.StartTransaction())
            {
                var pipeDataReader = new PipeDataReader(tr);
                foreach (Line item in allPipes)
                {
                    pipeDataReader.Read(item);
                    string diameter = pipeDataReader.Diameter;
                    var value = pipeDataReader.CFactor;
                    var blkName = pipeDataReader.Material + "|" + diameter;
                    if (!blkNameWithLength.ContainsKey(blkName))
                    {
                        blkNameWithLength[blkName] = 0;
                    }
                    // Each line's length is rounded to two decimals before it is added. Lines of
                    // 1.234 and 2.341 with the same key give 1.23 + 2.34 = 3.57.
                    blkNameWithLength[blkName] += Math.Round(item.Length, 2);
                    pipeDataReader.Close();
                }
                tr.Commit();
            }
            var pipeTables = new List<Dictionary<string, string>>();
            foreach (var blkName in blkNameWithLength.Keys)
            {
                var dictionary = new Dictionary<string, string>();
                var blockNameWithSize = blkName.Split('|');
                // The key was built as Material|Diameter, so a bar inside either value gives more
                // than two parts and aborts the whole table.
                if (blockNameWithSize.Length != 2)
                {
                    throw new Exception("invalid format");
                }
                var length = blkNameWithLength[blkName];
                dictionary.Add("Length", $"DOUBLE|{length}");
                dictionary.Add("Material", "STR|" + blockNameWithSize[0]);
                dictionary.Add("Size", "STR|" + blockNameWithSize[1]);
                pipeTables.Add(dictionary);
            }
            return pipeTables;
        }
    }
}
