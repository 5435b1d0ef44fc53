using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using GeneralEngineering.TableShit;

namespace GeneralEngineering
{
    /// <summary>
    /// Shows one list of material in a grid: a column for each of the table's column titles and a row for
    /// each of its rows, with the values without their type prefix.
    /// </summary>
    public class FormTable : Form
    {
        private DataGridView tableGridView;

        public FormTable(NSVTable table)
        {
            InitializeComponent();
            FormName = table.TableName;
            Text = table.TableName;
            foreach (var title in table.ColumnTitles)
            {
                tableGridView.Columns.Add(title, title);
            }
            foreach (var row in table.Rows)
            {
                tableGridView.Rows.Add(table.ColumnTitles.Select(title => row.TryGetValue(title, out var value) ? value.Substring(value.IndexOf('|') + 1) : "").ToArray<object>());
            }
        }

        /// <summary>
        /// The table's name, by which the chooser knows the form.
        /// </summary>
        public string FormName { get; }

        private void InitializeComponent()
        {
            this.tableGridView = new DataGridView();
            this.tableGridView.Name = "tableGridView";
            this.tableGridView.Dock = DockStyle.Fill;
            this.tableGridView.ReadOnly = true;
            this.tableGridView.AllowUserToAddRows = false;
            this.tableGridView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.AllCells;
            this.ClientSize = new Size(600, 250);
            this.Controls.Add(this.tableGridView);
            this.Name = "FormTable";
        }
    }
}
