using System;
using System.Collections.Generic;
using GeneralEngineering.TableShit.Validators;

namespace GeneralEngineering.TableShit
{
    /// <summary>
    /// A list of material to export: its name, its column titles, and its rows, each a value by column title
    /// with its type before a '|' ("STR|Black_Steel", "INT|3", "BLK|block name").
    /// </summary>
    public class NSVTable
    {
        private readonly List<Dictionary<string, string>> rows = new List<Dictionary<string, string>>();
        private readonly SimpleRowValidator validator;

        public NSVTable(string tableName, List<string> columnTitles, SimpleRowValidator validator)
        {
            TableName = tableName;
            ColumnTitles = columnTitles;
            this.validator = validator;
        }

        public string TableName { get; }
        public List<string> ColumnTitles { get; }
        public IEnumerable<Dictionary<string, string>> Rows => rows;

        /// <summary>
        /// Adds the row at the end once the validator has let it in.
        /// </summary>
        public void InsertRow(Dictionary<string, string> row)
        {
            validator.Validate(ColumnTitles, row);
            rows.Add(row);
        }
    }

    /// <summary>
    /// The same table under the other brand's name, as the table generator makes it.
    /// </summary>
    public class BRAVOTRATable(string tableName, List<string> columnTitles, SimpleRowValidator validator) : NSVTable(tableName, columnTitles, validator);
}

namespace GeneralEngineering.TableShit.Validators
{
    /// <summary>
    /// Lets a row into a table when each of its keys is one of the table's column titles and each value has its
    /// type before a '|', as the drawing table and the form read them.
    /// </summary>
    public class SimpleRowValidator
    {
        public void Validate(List<string> columnTitles, Dictionary<string, string> row)
        {
            foreach (var cell in row)
            {
                if (!columnTitles.Contains(cell.Key) || cell.Value == null || !cell.Value.Contains("|"))
                {
                    throw new ArgumentException($"The cell {cell.Key} = {cell.Value} does not fit the table's columns " + string.Join(", ", columnTitles));
                }
            }
        }
    }
}
