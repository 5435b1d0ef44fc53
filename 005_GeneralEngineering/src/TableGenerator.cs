/*
 * Builds tables from lists of string dictionaries, one dictionary per row. The sprinkler table has
 * three fixed columns, Symbol, Block Name and Quantity, plus every other key found in any input
 * dictionary. The pipe table has only the fixed columns Material, Size and Length. Both tables
 * check their rows with a SimpleRowValidator.
 */
using System.Collections.Generic;
using GeneralEngineering.TableShit;
using GeneralEngineering.TableShit.Validators;

namespace GeneralEngineering
{
    // ReSharper disable BuiltInTypeReferenceStyle
    // ReSharper restore CheckNamespace
    internal class TableGenerator
    {
        internal static BRAVOTRATable GetSprinklerTable(List<Dictionary<string,string>> blocks, string tableName)
        {
            
            var headers = new List<string>
            {
                "Symbol",
                "Block Name",
                "Quantity"

            };
            // Rows may carry different keys, so the extra columns are the union of their keys.
            var blockTags = FindAllTags(blocks);
            headers.AddRange(blockTags);

            var table = new BRAVOTRATable(tableName, headers, new SimpleRowValidator());

            foreach (var block in blocks) 
                table.InsertRow(block);
            
            return table;
            
        }
        
        private static IEnumerable<string> FindAllTags(List<Dictionary<string, string>> blocks)
        {
            // The set removes duplicates: rows with keys {Symbol, SIZE} and {SIZE, ELEV} give SIZE
            // and ELEV once each, in no guaranteed order.
            var returnVal = new HashSet<string>();

            foreach (var block in blocks)
            {
                foreach (var key in block.Keys)
                {
                    if (key != "Symbol" && key != "Block Name" && key != "Quantity") returnVal.Add(key);
                }
            }

            return returnVal;
        }

        internal static BRAVOTRATable GetPipeTable(List<Dictionary<string, string>> pipes, string TableName)
        {
            
            var headers = new List<string>
            {
                "Material",
                "Size",
                "Length",
            };

            var table = new BRAVOTRATable(TableName, headers, new SimpleRowValidator());

            foreach (var pipe in pipes)
                table.InsertRow(pipe);
            
            return table;
        }
    }
}
