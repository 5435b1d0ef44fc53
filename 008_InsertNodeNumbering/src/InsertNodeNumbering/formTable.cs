/*
 * Shows a small window with a three-column grid of start node, end node and pipe length, to which
 * rows are added one at a time through AddIntoTable. Each added row makes the grid fit its
 * content, then the size handler places the copy and export buttons under the grid's right end and
 * the form is sized around both. The table can be written to a new Excel workbook through Office
 * interop or copied to the clipboard as tab-separated text. The public Close flag turns true when
 * the form is closing or ClosedForm runs.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Runtime;
using Microsoft.Office.Interop.Excel;
using Autodesk.AutoCAD.DatabaseServices;
using DataTable = System.Data.DataTable;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;
using Exception = System.Exception;
using PelnoFen.Enums;
using ExcelApp = Microsoft.Office.Interop.Excel;
using Autodesk.AutoCAD.Geometry;
using System.Text;
using System.Windows.Forms;
using Autodesk.AutoCAD.Windows;

namespace InsertNodeNumbering
{
    public partial class formTable : Form
    {
        private DataGridView _dataGridView;
        /// <summary>
        /// This public field hides the inherited Form.Close method, which is why ClosedForm calls
        /// base.Close() to shut the window.
        /// </summary>
        public bool Close = false;
        public formTable(Unit unit)
        {
            InitializeComponent();

            // Any other Unit value keeps the designer's millimetre header.
            if (unit == Unit.millimeter)
            {
                dataGridView1.Columns[2].HeaderText = "Pipe Lenght (mm)";
            }
            else if (unit == Unit.feet)
            {
                dataGridView1.Columns[2].HeaderText = "Pipe Lenght (ft)";
            }

            dataGridView1.Margin = new Padding(0);
            dataGridView1.Padding = new Padding(0);
            
            dataGridView1.RowHeadersVisible = false;
            dataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize;
            dataGridView1.ColumnHeadersHeight = 20;
            dataGridView1.BorderStyle = BorderStyle.None;
            dataGridView1.CellBorderStyle = DataGridViewCellBorderStyle.Single;
            dataGridView1.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.ColumnHeader;
            
            // From here on, every size change of the grid moves the buttons and resizes the form.
            dataGridView1.SizeChanged += DataGridView1_SizeChanged;
            foreach (DataGridViewColumn col in dataGridView1.Columns)
            {
                col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
            }
            dataGridView1.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter;
            this.FormClosing += FormTable_FormClosing;
        }

        private void FormTable_FormClosing(object? sender, FormClosingEventArgs e)
        {
            Close = true;
        }

        private void DataGridView1_SizeChanged(object? sender, EventArgs e)
        {
            dataGridView1.Margin = new Padding(0);
            dataGridView1.Padding = new Padding(0);

            // Copy is right-aligned with a gap of 2% of its width and export sits left of it with
            // a 5% gap; e.g. grid 367 wide, buttons 124 wide: copy X = 367 - 124 - 2 = 241, export
            // X = 241 - 124 - 6 = 111, as Convert.ToInt32 rounds 2.48 to 2 and 6.2 to 6.
            CopyButtons.Location = new System.Drawing.Point((dataGridView1.Width - CopyButtons.Width) - Convert.ToInt32(CopyButtons.Width * 0.02), dataGridView1.Location.Y + dataGridView1.Height);
            ExportButtons.Location = new System.Drawing.Point((CopyButtons.Location.X - ExportButtons.Width) - Convert.ToInt32(ExportButtons.Width * 0.05), dataGridView1.Location.Y + dataGridView1.Height);
            CopyButtons.Top = dataGridView1.Bottom;
            ExportButtons.Top = dataGridView1.Bottom;

            int padding = 20;
            AdjustFormSize(padding);
        }

        public FormInput FormInput { get; set; }

        /// <summary>
        /// Rows.Add appends a row, but the values go to formInput.RowIndex, so that index must name
        /// an existing row, normally the one just added, or the indexer throws.
        /// </summary>
        public void AddIntoTable(FormInput formInput)
        {
            dataGridView1.Rows.Add();
            dataGridView1.Rows[formInput.RowIndex].Cells[0].Value = formInput.Col1;
            dataGridView1.Rows[formInput.RowIndex].Cells[1].Value = formInput.Col2;
            dataGridView1.Rows[formInput.RowIndex].Cells[2].Value = formInput.Col3;
            ResizeDataGridViewandForm();
            AdjustFormSize(20);
            // Calling the handler directly runs button placement and form sizing even when the
            // grid's size did not change and no SizeChanged event fired.
            DataGridView1_SizeChanged(this, EventArgs.Empty);
        }

        /// <summary>
        /// Width becomes the sum of each column's preferred width plus 40; the height comes from
        /// switching AutoSize on so the grid measures itself, reading it, then switching AutoSize
        /// off to keep that height fixed.
        /// </summary>
        private void ResizeDataGridViewandForm()
        {
            int sumofRowHeight = 0;
            int sumofColumnsWidth = 0;
            foreach (DataGridViewRow row in dataGridView1.Rows)
            {
                int rowHeight = row.GetPreferredHeight(row.Index, DataGridViewAutoSizeRowMode.AllCells, true);
                sumofRowHeight += rowHeight;
            }
            foreach (DataGridViewColumn column in dataGridView1.Columns)
            {
                int columnWidth = column.GetPreferredWidth(DataGridViewAutoSizeColumnMode.AllCells, true);
                sumofColumnsWidth += columnWidth;
            }
            var newSize = new System.Drawing.Size(sumofColumnsWidth, sumofRowHeight);
            dataGridView1.AutoSize = true;
            int height = dataGridView1.Height;
            dataGridView1.AutoSize = false;

            dataGridView1.Width = newSize.Width + 40;
            dataGridView1.Height = height;
            // Turning off the new-row line keeps a blank entry row from showing as the grid's last
            // line.
            dataGridView1.AllowUserToAddRows = false;
        }

        /// <summary>
        /// Height ends half a button below the export button; width ends at the grid's right edge
        /// plus padding, since that assignment comes last. AutoSize is off while assigning so the
        /// values take effect, then turned back on.
        /// </summary>
        private void AdjustFormSize(int padding)
        {
            this.AutoSize = false;
            this.Height = ExportButtons.Location.Y + ExportButtons.Height + Convert.ToInt32(ExportButtons.Height / 2);
            this.Width = CopyButtons.Location.X + CopyButtons.Width + padding;
            this.Width = dataGridView1.Location.X + dataGridView1.Width + padding;
            this.AutoSize = true;
        }

        private void formTable_Load(object sender, EventArgs e)
        {
            dataGridView1.RowHeadersVisible = false;
        }

        public void ClosedForm()
        {
            // Close is set before the answer is checked, so it is true whether the user picks Yes
            // or No.
            var popup = MessageBox.Show("Do you want to close form", "Node table", MessageBoxButtons.YesNo);
            Close = true;
            if (popup == DialogResult.Yes)
            {
                // Yes keeps a reference to the grid in _dataGridView before closing; No shows the
                // form again.
                _dataGridView = dataGridView1;
                base.Close();
            }
            else
                Show();
        }

        private void ExportButtons_Click(object sender, EventArgs e)
        {
            ExportDataGridViewToExcel(dataGridView1);
        }

        private void ExportDataGridViewToExcel(DataGridView dgv)
        {
            try
            {
                // Starts a new Excel instance with one new workbook whose active sheet receives
                // the table.
                ExcelApp.Application xlApp = new ExcelApp.Application();
                xlApp.Application.Workbooks.Add(Type.Missing);
                ExcelApp._Worksheet xlWorksheet = (ExcelApp._Worksheet)xlApp.ActiveSheet;

                // Excel cells are 1-based and row 1 holds the headers, so grid cell [i, j] goes to
                // Excel row i+2, column j+1; grid row 0, column 0 lands in A2.
                for (int i = 1; i < dgv.Columns.Count + 1; i++)
                {
                    xlWorksheet.Cells[1, i] = dgv.Columns[i - 1].HeaderText;
                }

                for (int i = 0; i < dgv.Rows.Count; i++)
                {
                    for (int j = 0; j < dgv.Columns.Count; j++)
                    {
                        // Null cells are left blank in the sheet.
                        if (dgv.Rows[i].Cells[j].Value != null)
                        {
                            xlWorksheet.Cells[i + 2, j + 1] = dgv.Rows[i].Cells[j].Value.ToString();
                        }
                    }
                }
                System.Windows.Forms.SaveFileDialog saveFileDialog = new System.Windows.Forms.SaveFileDialog
                {
                    Filter = "Excel files (*.xlsx)|*.xlsx",
                    FilterIndex = 2,
                    RestoreDirectory = true
                };
                // Nothing is saved when the dialog is dismissed; Quit still runs afterwards.
                if (saveFileDialog.ShowDialog() == DialogResult.OK)
                {
                    xlWorksheet.SaveAs(saveFileDialog.FileName);
                    MessageBox.Show("Export Successful");
                }
                xlApp.Quit();
            }
            catch (Exception ex)
            {
                MessageBox.Show("Error: " + ex.Message);
            }
        }

        private void CopyButtons_Click(object sender, EventArgs e)
        {
            CopyDataGridViewToClipboard(dataGridView1);
        }

        private void CopyDataGridViewToClipboard(DataGridView dgv)
        {
            // Each line is tab-separated with a trailing tab, which spreadsheets split into
            // columns on paste.
            StringBuilder dataPaset = new StringBuilder();

            // Append column headers
            for (int i = 0; i < dgv.Columns.Count; i++)
            {
                dataPaset.Append(dgv.Columns[i].HeaderText + "\t");
            }
            dataPaset.AppendLine();

            // Append data rows
            for (int i = 0; i < dgv.Rows.Count; i++)
            {
                for (int j = 0; j < dgv.Columns.Count; j++)
                {
                    // A null cell adds nothing, not even a tab, so later values on that line move
                    // one column left.
                    if (dgv.Rows[i].Cells[j].Value != null)
                    {
                        dataPaset.Append(dgv.Rows[i].Cells[j].Value.ToString() + "\t");
                    }
                }
                dataPaset.AppendLine();
            }

            Clipboard.SetText(dataPaset.ToString());
            MessageBox.Show("Data copied to clipboard");
        }

        private void dataGridView1_CellContentClick(object sender, DataGridViewCellEventArgs e)
        {

        }
    }
}
