/*
 * Builds and maintains the dropdown rows of the form's piping and fitting tables, where row 0
 * holds header labels and each later row describes one material entry with its size range, type
 * and, for piping, schedule and joining choices. The constructor first cuts the folder out of the
 * active AutoCAD drawing's name and stops setup when there is no folder. For the system piping and
 * system fitting tables, a title-row method fills row 0, addRow appends a row that starts with a
 * material dropdown, and the other create methods put dropdowns into fixed columns of row x. Each
 * dropdown is also stored in a 1000-slot array indexed by row number, which removeRow uses to
 * reset selections before the row's controls are taken out. The standpipe piping table only gets
 * its title row here.
 */
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;

namespace Form1

{
    
    public partial class FormProj : Form
    {
        public MText Result = new MText();
        public string fontStyle = "";
        /// <summary>
        /// Cleared by the constructor when the active drawing's name holds no folder; the form's
        /// components are then not initialized.
        /// </summary>
        public bool formSaving = true;
        /// <summary>
        /// Folder part of the active drawing's name, ending with its separator, e.g.
        /// D:\Work\Plan.dwg becomes D:\Work\.
        /// </summary>
        private string _filePath = "";


        
        /// <summary>
        /// Slot i holds the dropdown last placed in row i of systemPipingTable, one array per
        /// column, so row numbers must stay below 1000.
        /// </summary>
        private ComboBox[] materialComboxSystemPiping =  new ComboBox[1000];
        private ComboBox[] typeCombosSystemPiping =  new ComboBox[1000];
        private ComboBox[] startSizeCombosSystemPiping =  new ComboBox[1000];
        private ComboBox[] endSizeCombosSystemPiping =  new ComboBox[1000];
        private ComboBox[] schCombosSystemPiping =  new ComboBox[1000];
        private ComboBox[] techCombosSystemPiping =  new ComboBox[1000];

        /// <summary>
        /// Same row-indexed slots for the four dropdown columns of systemFittingTable.
        /// </summary>
        private ComboBox[] materialComboxSystemFitting =  new ComboBox[1000];
        private ComboBox[] typeCombosSystemFitting =  new ComboBox[1000];
        private ComboBox[] startSizeCombosSystemFitting =  new ComboBox[1000];
        private ComboBox[] endSizeCombosSystemFitting = new ComboBox[1000];

        /// <summary>
        /// Same row-indexed slots for the six dropdown columns of standpipePipingTable.
        /// </summary>
        private ComboBox[] materialComboxStandpipePiping = new ComboBox[1000];
        private ComboBox[] typeCombosStandpipePiping = new ComboBox[1000];
        private ComboBox[] startSizeCombosStandpipePiping = new ComboBox[1000];
        private ComboBox[] endSizeCombosStandpipePiping = new ComboBox[1000];
        private ComboBox[] schCombosStandpipePiping = new ComboBox[1000];
        private ComboBox[] techCombosStandpipePiping = new ComboBox[1000];

        /// <summary>
        /// Same row-indexed slots for the four dropdown columns of the standpipe fitting table.
        /// </summary>
        private ComboBox[] materialComboxStandpipeFitting = new ComboBox[1000];
        private ComboBox[] typeCombosStandpipeFitting = new ComboBox[1000];
        private ComboBox[] startSizeCombosStandpipeFitting = new ComboBox[1000];
        private ComboBox[] endSizeCombosStandpipeFitting = new ComboBox[1000];


        /// <summary>
        /// Needs an open AutoCAD document; its Name supplies the path from which the drawing's
        /// folder is cut.
        /// </summary>
        public FormProj()
        {
            //=============================================================================INITIALIZING AutoCAD APPLICATION
            var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            var db = doc.Database;
            var ed = doc.Editor;

            _filePath = doc.Name;
            // Scanning from the end removes one character per step until a folder separator is met.
            // If there is none at all, every character is removed.
            for (var i = _filePath.Length-1; i >= 0; i--)
            {
                // Either a backslash or the platform separator stops the scan, so the separator
                // itself stays at the end of the folder path.
                if (_filePath[i] == '\\' || _filePath[i] == System.IO.Path.DirectorySeparatorChar) break;
                _filePath=_filePath.Remove(i, 1);
            }

            // An empty result means the name held no folder at all, e.g. a name of just
            // Drawing1.dwg is reduced to nothing.
            if (_filePath.Length == 0)
            {
                MessageBox.Show("Please Save Your Layout First !", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                formSaving = false;
                // Returning here skips InitializeComponent, so none of the designer controls
                // exist; formSaving set to false is what signals this.
                return;
            }

            InitializeComponent();
        }
        





        /// <summary>
        /// Fills header row 0 with six labels in columns 0 to 5; the create methods below put their
        /// dropdowns into the same columns, so a column change must be made in both places.
        /// </summary>
        private void creatTitleRowSystemPiping()
        {
            var materialChooseLabel = new Label();
            materialChooseLabel.Name = "materialChooseLabel";
            materialChooseLabel.Text = "material";
            // Anchoring all four sides stretches each label over its whole cell, so the centred
            // text stays centred when the table resizes.
            materialChooseLabel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            materialChooseLabel.TextAlign = ContentAlignment.MiddleCenter;

            systemPipingTable.Controls.Add(materialChooseLabel, 0, 0);

            var tableStartSizeLabel = new Label();
            tableStartSizeLabel.Name = "tableStartSizeLabel";
            tableStartSizeLabel.Text = "Start Range";
            tableStartSizeLabel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            tableStartSizeLabel.TextAlign = ContentAlignment.MiddleCenter;

            systemPipingTable.Controls.Add(tableStartSizeLabel, 1, 0);

            var tableEndSizeLabel = new Label();
            tableEndSizeLabel.Name = "tableEndSizeLabel";
            tableEndSizeLabel.Text = "End Range";
            tableEndSizeLabel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            tableEndSizeLabel.TextAlign = ContentAlignment.MiddleCenter;

            systemPipingTable.Controls.Add(tableEndSizeLabel, 2, 0);

            var tableTypeLabel = new Label();
            tableTypeLabel.Name = "tableTypeLabel";
            tableTypeLabel.Text = "Type";
            tableTypeLabel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            tableTypeLabel.TextAlign = ContentAlignment.MiddleCenter;

            systemPipingTable.Controls.Add(tableTypeLabel, 3, 0);

            var tableSchLabel = new Label();
            tableSchLabel.Name = "tableSchLabel";
            tableSchLabel.Text = "Sch.";
            tableSchLabel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            tableSchLabel.TextAlign = ContentAlignment.MiddleCenter;

            systemPipingTable.Controls.Add(tableSchLabel, 4, 0);

            var tabletechLabel = new Label();
            tabletechLabel.Name = "tabletechLabel";
            tabletechLabel.Text = "Joining Techniques";
            tabletechLabel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            tabletechLabel.TextAlign = ContentAlignment.MiddleCenter;

            systemPipingTable.Controls.Add(tabletechLabel, 5, 0);
        }

        /// <summary>
        /// The array is indexed by RowCount-1 while the combo is placed in row x, so the two agree
        /// only when x is the table's last row, as when addRowSystemPiping calls it.
        /// </summary>
        private void creatMaterialComboSystemPiping(int x)
        {
            var materialComboBox = new ComboBox();
            // This name prefix is what clearComboRowSystemPiping tests to spare the material
            // dropdown when it hides the rest of the row.
            materialComboBox.Name = "materialComboSystemPiping" + x;
            materialComboBox.Items.Add("Ferrous");
            materialComboBox.Items.Add("Copper");
            materialComboBox.Items.Add("CPVC");
            materialComboBox.Items.Add("Brass");
            materialComboBox.Items.Add("Stainless Steel");
            // DropDownList restricts input to the listed items, so the selection is one of them or
            // none, which is index -1.
            materialComboBox.DropDownStyle = ComboBoxStyle.DropDownList;

            materialComboxSystemPiping[systemPipingTable.RowCount-1] = materialComboBox;
            systemPipingTable.Controls.Add(materialComboxSystemPiping[systemPipingTable.RowCount-1], 0, x);

            // Selection changes of the material dropdown go to
            // rootCombo_SelectedIndexChangedSystemPiping.
            materialComboxSystemPiping[systemPipingTable.RowCount-1].SelectedIndexChanged += rootCombo_SelectedIndexChangedSystemPiping;
        }

        /// <summary>
        /// Thirteen sizes from 1" to 12" in column 1; index 0 is 1" and index 12 is 12".
        /// </summary>
        private void creatStartSizeNo1ComboSystemPiping(int x)
        {
            var startSizeCombo = new ComboBox();
            startSizeCombo.Name = "startSizeComboSystemPiping" + x;
            startSizeCombo.Items.Add("1\"");
            startSizeCombo.Items.Add("1 1/4\"");
            startSizeCombo.Items.Add("1 1/2\"");
            startSizeCombo.Items.Add("2\"");
            startSizeCombo.Items.Add("2 1/2\"");
            startSizeCombo.Items.Add("3\"");
            startSizeCombo.Items.Add("3 1/2\"");
            startSizeCombo.Items.Add("4\"");
            startSizeCombo.Items.Add("5\"");
            startSizeCombo.Items.Add("6\"");
            startSizeCombo.Items.Add("8\"");
            startSizeCombo.Items.Add("10\"");
            startSizeCombo.Items.Add("12\"");
            startSizeCombo.DropDownStyle = ComboBoxStyle.DropDownList;
            

            // The array slot now points at this newest dropdown; Controls.Add does not take out a
            // dropdown already added at this cell.
            startSizeCombosSystemPiping[x] = startSizeCombo;
            systemPipingTable.Controls.Add(startSizeCombosSystemPiping[x], 1, x);
        }
        
        /// <summary>
        /// Same thirteen sizes as the start list, placed in column 2 under the End Range header.
        /// </summary>
        private void creatEndSizeNo1ComboSystemPiping(int x)
        {
            var endSizeCombo = new ComboBox();
            endSizeCombo.Name = "endSizeComboSystemPiping" + x;
            endSizeCombo.Items.Add("1\"");
            endSizeCombo.Items.Add("1 1/4\"");
            endSizeCombo.Items.Add("1 1/2\"");
            endSizeCombo.Items.Add("2\"");
            endSizeCombo.Items.Add("2 1/2\"");
            endSizeCombo.Items.Add("3\"");
            endSizeCombo.Items.Add("3 1/2\"");
            endSizeCombo.Items.Add("4\"");
            endSizeCombo.Items.Add("5\"");
            endSizeCombo.Items.Add("6\"");
            endSizeCombo.Items.Add("8\"");
            endSizeCombo.Items.Add("10\"");
            endSizeCombo.Items.Add("12\"");
            endSizeCombo.DropDownStyle = ComboBoxStyle.DropDownList;

            endSizeCombosSystemPiping[x] = endSizeCombo;
            systemPipingTable.Controls.Add(endSizeCombosSystemPiping[x], 2, x);
        }

        /// <summary>
        /// Like creatStartSizeNo1ComboSystemPiping but the list ends at 10", twelve items; shared
        /// sizes keep the same index, e.g. index 11 is 10" in both.
        /// </summary>
        private void creatStartSizeNo2ComboSystemPiping(int x)
        {
            var startSizeCombo = new ComboBox();
            startSizeCombo.Name = "startSizeComboSystemPiping" + x;
            startSizeCombo.Items.Add("1\"");
            startSizeCombo.Items.Add("1 1/4\"");
            startSizeCombo.Items.Add("1 1/2\"");
            startSizeCombo.Items.Add("2\"");
            startSizeCombo.Items.Add("2 1/2\"");
            startSizeCombo.Items.Add("3\"");
            startSizeCombo.Items.Add("3 1/2\"");
            startSizeCombo.Items.Add("4\"");
            startSizeCombo.Items.Add("5\"");
            startSizeCombo.Items.Add("6\"");
            startSizeCombo.Items.Add("8\"");
            startSizeCombo.Items.Add("10\"");
            startSizeCombo.DropDownStyle = ComboBoxStyle.DropDownList;

            startSizeCombosSystemPiping[x] = startSizeCombo;
            systemPipingTable.Controls.Add(startSizeCombosSystemPiping[x], 1, x);
        }
        
        /// <summary>
        /// Like creatEndSizeNo1ComboSystemPiping but without 12", so the largest index is 11.
        /// </summary>
        private void creatEndSizeNo2ComboSystemPiping(int x)
        {
            var endSizeCombo = new ComboBox();
            endSizeCombo.Name = "endSizeComboSystemPiping" + x;
            endSizeCombo.Items.Add("1\"");
            endSizeCombo.Items.Add("1 1/4\"");
            endSizeCombo.Items.Add("1 1/2\"");
            endSizeCombo.Items.Add("2\"");
            endSizeCombo.Items.Add("2 1/2\"");
            endSizeCombo.Items.Add("3\"");
            endSizeCombo.Items.Add("3 1/2\"");
            endSizeCombo.Items.Add("4\"");
            endSizeCombo.Items.Add("5\"");
            endSizeCombo.Items.Add("6\"");
            endSizeCombo.Items.Add("8\"");
            endSizeCombo.Items.Add("10\"");
            endSizeCombo.DropDownStyle = ComboBoxStyle.DropDownList;

            endSizeCombosSystemPiping[x] = endSizeCombo;
            systemPipingTable.Controls.Add(endSizeCombosSystemPiping[x], 2, x);
        }
        
        /// <summary>
        /// Two type choices in column 3 under the Type header; the name carries No1 so it differs
        /// from the No2 variant.
        /// </summary>
        private void creatTypeNo1ComboSystemPiping(int x)
        {
            var typeCombo = new ComboBox();
            typeCombo.Name = "typeComboNo1SystemPiping" + x;
            typeCombo.Items.Add("Steel");
            typeCombo.Items.Add("Galvanized");
            typeCombo.DropDownStyle = ComboBoxStyle.DropDownList;

            typeCombosSystemPiping[x] = typeCombo;
            systemPipingTable.Controls.Add(typeCombosSystemPiping[x], 3, x);
        }
        
        /// <summary>
        /// Three choices K, L and M in the same column and array slot as the No1 variant, so
        /// creating one replaces the array's reference to the other.
        /// </summary>
        private void creatTypeNo2ComboSystemPiping(int x)
        {
            var typeCombo = new ComboBox();
            typeCombo.Name = "typeComboNo2SystemPiping" + x;
            typeCombo.Items.Add("K");
            typeCombo.Items.Add("L");
            typeCombo.Items.Add("M");
            typeCombo.DropDownStyle = ComboBoxStyle.DropDownList;

            typeCombosSystemPiping[x] = typeCombo;
            systemPipingTable.Controls.Add(typeCombosSystemPiping[x], 3, x);
        }
        
        /// <summary>
        /// Schedule values are kept as strings, so the item index rather than a numeric value
        /// identifies the choice, e.g. "40" is index 3.
        /// </summary>
        private void creatSchComboSystemPiping(int x)
        {
            var schCombo = new ComboBox();
            schCombo.Name = "schComboSystemPiping" + x;
            schCombo.Items.Add("7");
            schCombo.Items.Add("10");
            schCombo.Items.Add("30");
            schCombo.Items.Add("40");
            schCombo.Items.Add("80");
            schCombo.DropDownStyle = ComboBoxStyle.DropDownList;

            schCombosSystemPiping[x] = schCombo;
            systemPipingTable.Controls.Add(schCombosSystemPiping[x], 4, x);
        }

        /// <summary>
        /// Four joining methods in column 5 under the Joining Techniques header.
        /// </summary>
        private void creatTechComboSystemPiping(int x)
        {
            var techCombo = new ComboBox();
            techCombo.Name = "techComboSystemPiping" + x;
            techCombo.Items.Add("Welding");
            techCombo.Items.Add("Threaded");
            techCombo.Items.Add("Roll-grooved");
            techCombo.Items.Add("Cut-grooved");
            techCombo.DropDownStyle = ComboBoxStyle.DropDownList;

            techCombosSystemPiping[x] = techCombo;
            systemPipingTable.Controls.Add(techCombosSystemPiping[x], 5, x);
        }

        /// <summary>
        /// Hides rather than removes each dropdown in row x except the material one, so they stay
        /// in Controls, in the arrays and in what removeRowSystemPiping later collects for that
        /// row.
        /// </summary>
        private void clearComboRowSystemPiping(int x)
        {
            // Only Visible changes inside the loop, so walking the live Controls collection is not
            // disturbed.
            foreach (var ctrl in systemPipingTable.Controls.Cast<Control>().Where(ctrl =>
                         systemPipingTable.GetCellPosition(ctrl).Row == x))
            {
                // The material dropdown is recognised by its name prefix; labels fail the ComboBox
                // test, so the header row is left intact even when x is 0.
                if ((ctrl is ComboBox) && (!ctrl.Name.Contains("materialComboSystemPiping")))
                {
                    ctrl.Visible = false;
                }
            }
        }

        /// <summary>
        /// Needs RowCount of at least 1, the header row, beforehand, since the height step divides
        /// by RowCount-1 after the increment.
        /// </summary>
        private void addRowSystemPiping()
        {
            systemPipingTable.RowCount++;
            // Every row gets the same 100 percent weight, so rows share the table's height
            // equally.
            systemPipingTable.RowStyles.Add(new RowStyle(SizeType.Percent, 100));
            // Passing RowCount-1 makes the row number equal to the array slot that
            // creatMaterialComboSystemPiping writes.
            creatMaterialComboSystemPiping(systemPipingTable.RowCount-1);
            // Width follows 96% of the panel; height grows by the average row height, e.g. 30 with
            // RowCount 2 becomes 30 + 30/1 = 60, then 60 with RowCount 3 becomes 60 + 60/2 = 90,
            // using integer division.
            systemPipingTable.Size = new Size(System.Convert.ToInt32(systemPipingPanel.Width * 0.96), systemPipingTable.Size.Height + systemPipingTable.Size.Height / (systemPipingTable.RowCount-1));
        }
        /// <summary>
        /// Takes out the last row; RowCount-1 keeps naming that row throughout the loop because
        /// RowCount is decremented only after it.
        /// </summary>
        private void removeRowSystemPiping()
        {
            // ToList takes a snapshot of the row's controls, so removing them does not change the
            // sequence being walked.
            var controlsToRemove = systemPipingTable.Controls.Cast<Control>()
                .Where(ctrl => systemPipingTable.GetCellPosition(ctrl).Row == systemPipingTable.RowCount-1)
                .ToList();
            
            // List position i stands for a column, 0 material through 5 joining technique, which
            // holds when the controls were added to the row in column order; positions past 5 are
            // only removed.
            for (var i = controlsToRemove.Count - 1; i >= 0; i--)
            {
                systemPipingTable.Controls.Remove(controlsToRemove[i]);
                // Resetting to -1 leaves each array slot holding the removed dropdown with nothing
                // chosen.
                if(i == 0) materialComboxSystemPiping[systemPipingTable.RowCount-1].SelectedIndex = -1;
                if(i == 1) startSizeCombosSystemPiping[systemPipingTable.RowCount-1].SelectedIndex = -1;
                if(i == 2) endSizeCombosSystemPiping[systemPipingTable.RowCount-1].SelectedIndex = -1;
                if(i == 3) typeCombosSystemPiping[systemPipingTable.RowCount-1].SelectedIndex = -1;
                if(i == 4) schCombosSystemPiping[systemPipingTable.RowCount-1].SelectedIndex = -1;
                if(i == 5) techCombosSystemPiping[systemPipingTable.RowCount-1].SelectedIndex = -1;
            }
            
            // The row style is removed before the decrement, while RowCount-1 still indexes the
            // last style.
            systemPipingTable.RowStyles.RemoveAt(systemPipingTable.RowCount-1); 
            systemPipingTable.RowCount--;
            // Height drops by a fixed 30 pixels, which undoes one addRowSystemPiping step when
            // rows are 30 high, e.g. 90 back to 60.
            systemPipingTable.Size = new Size(System.Convert.ToInt32(systemPipingPanel.Width * 0.96), systemPipingTable.Size.Height - 30);
        }


        /// <summary>
        /// Header row 0 of systemFittingTable has four columns: material, start range, end range
        /// and type, with no Sch. or joining columns.
        /// </summary>
        private void creatTitleRowSystemFitting()
        {
            var materialChooseLabel = new Label();
            materialChooseLabel.Name = "materialChooseLabel";
            materialChooseLabel.Text = "material";
            materialChooseLabel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            materialChooseLabel.TextAlign = ContentAlignment.MiddleCenter;

            systemFittingTable.Controls.Add(materialChooseLabel, 0, 0);

            var tableStartSizeLabel = new Label();
            tableStartSizeLabel.Name = "tableStartSizeLabel";
            tableStartSizeLabel.Text = "Start Range";
            tableStartSizeLabel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            tableStartSizeLabel.TextAlign = ContentAlignment.MiddleCenter;

            systemFittingTable.Controls.Add(tableStartSizeLabel, 1, 0);

            var tableEndSizeLabel = new Label();
            tableEndSizeLabel.Name = "tableEndSizeLabel";
            tableEndSizeLabel.Text = "End Range";
            tableEndSizeLabel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            tableEndSizeLabel.TextAlign = ContentAlignment.MiddleCenter;

            systemFittingTable.Controls.Add(tableEndSizeLabel, 2, 0);

            var tableTypeLabel = new Label();
            tableTypeLabel.Name = "tableTypeLabel";
            tableTypeLabel.Text = "Type";
            tableTypeLabel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            tableTypeLabel.TextAlign = ContentAlignment.MiddleCenter;

            systemFittingTable.Controls.Add(tableTypeLabel, 3, 0);
        }
        /// <summary>
        /// Same pattern as the piping material dropdown, with seven fitting materials and its own
        /// handler; slot RowCount-1 matches row x only for the last row.
        /// </summary>
        private void creatMaterialComboSystemFitting(int x)
        {
            var materialComboBox = new ComboBox();
            // The Sytem spelling must match the prefix tested in clearComboRowSystemFitting, or
            // the material dropdown would be hidden with the rest.
            materialComboBox.Name = "materialComboSytemFitting" + x;
            materialComboBox.Items.Add("Cast Iron");
            materialComboBox.Items.Add("Malleable Iron");
            materialComboBox.Items.Add("Steel");
            materialComboBox.Items.Add("Copper");
            materialComboBox.Items.Add("CPVC");
            materialComboBox.Items.Add("Bronze");
            materialComboBox.Items.Add("Stainless Steel");
            materialComboBox.DropDownStyle = ComboBoxStyle.DropDownList;

            materialComboxSystemFitting[systemFittingTable.RowCount-1] = materialComboBox;
            systemFittingTable.Controls.Add(materialComboxSystemFitting[systemFittingTable.RowCount-1], 0, x);

            materialComboxSystemFitting[systemFittingTable.RowCount-1].SelectedIndexChanged += rootCombo_SelectedIndexChangedSystemFitting;
        }

        /// <summary>
        /// Thirteen sizes from 1" to 12" in column 1; addRowSystemFitting creates it with every new
        /// row.
        /// </summary>
        private void creatStartSizeComboSystemFitting(int x)
        {
            var startSizeCombo = new ComboBox();
            startSizeCombo.Name = "startSizeComboSytemFitting" + x;
            startSizeCombo.Items.Add("1\"");
            startSizeCombo.Items.Add("1 1/4\"");
            startSizeCombo.Items.Add("1 1/2\"");
            startSizeCombo.Items.Add("2\"");
            startSizeCombo.Items.Add("2 1/2\"");
            startSizeCombo.Items.Add("3\"");
            startSizeCombo.Items.Add("3 1/2\"");
            startSizeCombo.Items.Add("4\"");
            startSizeCombo.Items.Add("5\"");
            startSizeCombo.Items.Add("6\"");
            startSizeCombo.Items.Add("8\"");
            startSizeCombo.Items.Add("10\"");
            startSizeCombo.Items.Add("12\"");
            startSizeCombo.DropDownStyle = ComboBoxStyle.DropDownList;
            

            startSizeCombosSystemFitting[x] = startSizeCombo;
            systemFittingTable.Controls.Add(startSizeCombosSystemFitting[x], 1, x);
        }
        
        /// <summary>
        /// Same thirteen sizes in column 2, also created with every new row.
        /// </summary>
        private void creatEndSizeComboSystemFitting(int x)
        {
            var endSizeCombo = new ComboBox();
            endSizeCombo.Name = "endSizeComboSytemFitting" + x;
            endSizeCombo.Items.Add("1\"");
            endSizeCombo.Items.Add("1 1/4\"");
            endSizeCombo.Items.Add("1 1/2\"");
            endSizeCombo.Items.Add("2\"");
            endSizeCombo.Items.Add("2 1/2\"");
            endSizeCombo.Items.Add("3\"");
            endSizeCombo.Items.Add("3 1/2\"");
            endSizeCombo.Items.Add("4\"");
            endSizeCombo.Items.Add("5\"");
            endSizeCombo.Items.Add("6\"");
            endSizeCombo.Items.Add("8\"");
            endSizeCombo.Items.Add("10\"");
            endSizeCombo.Items.Add("12\"");
            endSizeCombo.DropDownStyle = ComboBoxStyle.DropDownList;

            endSizeCombosSystemFitting[x] = endSizeCombo;
            systemFittingTable.Controls.Add(endSizeCombosSystemFitting[x], 2, x);
        }
        
        /// <summary>
        /// Type variants No1 to No5 all use column 3, array slot x and the same name, and differ
        /// only in their lists; No1 offers Threaded and Flanged.
        /// </summary>
        private void creatTypeNo1ComboSystemFitting(int x)
        {
            var typeCombo = new ComboBox();
            typeCombo.Name = "typeComboSytemFitting" + x;
            typeCombo.Items.Add("Threaded");
            typeCombo.Items.Add("Flanged");
            typeCombo.DropDownStyle = ComboBoxStyle.DropDownList;

            typeCombosSystemFitting[x] = typeCombo;
            systemFittingTable.Controls.Add(typeCombosSystemFitting[x], 3, x);
        
        }
        
        /// <summary>
        /// A single choice, Threaded, at index 0.
        /// </summary>
        private void creatTypeNo2ComboSystemFitting(int x)
        {
            var typeCombo = new ComboBox();
            typeCombo.Name = "typeComboSytemFitting" + x;
            typeCombo.Items.Add("Threaded");
            typeCombo.DropDownStyle = ComboBoxStyle.DropDownList;

            typeCombosSystemFitting[x] = typeCombo;
            systemFittingTable.Controls.Add(typeCombosSystemFitting[x], 3, x);
        }
        
        /// <summary>
        /// Five joint types, from index 0 Threaded to index 4 Welded.
        /// </summary>
        private void creatTypeNo3ComboSystemFitting(int x)
        {
            var typeCombo = new ComboBox();
            typeCombo.Name = "typeComboSytemFitting" + x;
            typeCombo.Items.Add("Threaded");
            typeCombo.Items.Add("Buttweld");
            typeCombo.Items.Add("Flanged");
            typeCombo.Items.Add("Socket");
            typeCombo.Items.Add("Welded");
            typeCombo.DropDownStyle = ComboBoxStyle.DropDownList;

            typeCombosSystemFitting[x] = typeCombo;
            systemFittingTable.Controls.Add(typeCombosSystemFitting[x], 3, x);
        }
        
        /// <summary>
        /// A single choice, Solder Joint, at index 0.
        /// </summary>
        private void creatTypeNo4ComboSystemFitting(int x)
        {
            var typeCombo = new ComboBox();
            typeCombo.Name = "typeComboSytemFitting" + x;
            typeCombo.Items.Add("Solder Joint");
            typeCombo.DropDownStyle = ComboBoxStyle.DropDownList;

            typeCombosSystemFitting[x] = typeCombo;
            systemFittingTable.Controls.Add(typeCombosSystemFitting[x], 3, x);
        }
        
        /// <summary>
        /// Two choices, Threaded at index 0 and Socket at index 1.
        /// </summary>
        private void creatTypeNo5ComboSystemFitting(int x)
        {
            var typeCombo = new ComboBox();
            typeCombo.Name = "typeComboSytemFitting" + x;
            typeCombo.Items.Add("Threaded");
            typeCombo.Items.Add("Socket");
            typeCombo.DropDownStyle = ComboBoxStyle.DropDownList;

            typeCombosSystemFitting[x] = typeCombo;
            systemFittingTable.Controls.Add(typeCombosSystemFitting[x], 3, x);
        }

        /// <summary>
        /// Hides each dropdown in row x except the material one, which is found by its name prefix;
        /// hidden ones stay in Controls and in the arrays.
        /// </summary>
        private void clearComboRowSystemFitting(int x)
        {
            foreach (var ctrl in systemFittingTable.Controls.Cast<Control>().Where(ctrl =>
                         systemFittingTable.GetCellPosition(ctrl).Row == x))
            {
                if ((ctrl is ComboBox) && (!ctrl.Name.Contains("materialComboSytemFitting")))
                {
                    ctrl.Visible = false;
                }
            }
        }

        /// <summary>
        /// A new fitting row gets its material, start and end dropdowns at once and in column
        /// order, so positions 0 to 2 in removeRowSystemFitting line up with them.
        /// </summary>
        private void addRowSystemFitting()
        {
            systemFittingTable.RowCount++;
            systemFittingTable.RowStyles.Add(new RowStyle(SizeType.Percent, 100));
            creatMaterialComboSystemFitting(systemFittingTable.RowCount-1);
            creatStartSizeComboSystemFitting(systemFittingTable.RowCount-1);
            creatEndSizeComboSystemFitting(systemFittingTable.RowCount-1);
            // Same height step as addRowSystemPiping, adding the average row height, so RowCount
            // must be at least 2 after the increment.
            systemFittingTable.Size = new Size(System.Convert.ToInt32(systemFittingPanel.Width * 0.96), systemFittingTable.Size.Height + systemFittingTable.Size.Height / (systemFittingTable.RowCount-1));
        }
        /// <summary>
        /// Takes out the last fitting row; list positions 0 to 3 reset material, start, end and
        /// type, and RowCount is decremented only after the loop.
        /// </summary>
        private void removeRowSystemFitting()
        {
            var controlsToRemove = systemFittingTable.Controls.Cast<Control>()
                .Where(ctrl => systemFittingTable.GetCellPosition(ctrl).Row == systemFittingTable.RowCount-1)
                .ToList();
            
            for (var i = controlsToRemove.Count - 1; i >= 0; i--)
            {
                systemFittingTable.Controls.Remove(controlsToRemove[i]);
                if(i == 0) materialComboxSystemFitting[systemFittingTable.RowCount-1].SelectedIndex = -1;
                if(i == 1) startSizeCombosSystemFitting[systemFittingTable.RowCount-1].SelectedIndex = -1;
                if(i == 2) endSizeCombosSystemFitting[systemFittingTable.RowCount-1].SelectedIndex = -1;
                if(i == 3) typeCombosSystemFitting[systemFittingTable.RowCount-1].SelectedIndex = -1;
            }
            
            systemFittingTable.RowStyles.RemoveAt(systemFittingTable.RowCount-1); 
            systemFittingTable.RowCount--;
            // Height drops by a fixed 30 pixels per removed row, matching one add step only when
            // rows are 30 high.
            systemFittingTable.Size = new Size(System.Convert.ToInt32(systemFittingPanel.Width * 0.96), systemFittingTable.Size.Height - 30);
        }
        

        
        /// <summary>
        /// Fills row 0 of standpipePipingTable with the same six headers in the same columns as the
        /// system piping table.
        /// </summary>
        private void creatTitleRowStandpipePiping()
        {
            var materialChooseLabel = new Label();
            materialChooseLabel.Name = "materialChooseLabel";
            materialChooseLabel.Text = "material";
            materialChooseLabel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            materialChooseLabel.TextAlign = ContentAlignment.MiddleCenter;

            standpipePipingTable.Controls.Add(materialChooseLabel, 0, 0);

            var tableStartSizeLabel = new Label();
            tableStartSizeLabel.Name = "tableStartSizeLabel";
            tableStartSizeLabel.Text = "Start Range";
            tableStartSizeLabel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            tableStartSizeLabel.TextAlign = ContentAlignment.MiddleCenter;

            standpipePipingTable.Controls.Add(tableStartSizeLabel, 1, 0);

            var tableEndSizeLabel = new Label();
            tableEndSizeLabel.Name = "tableEndSizeLabel";
            tableEndSizeLabel.Text = "End Range";
            tableEndSizeLabel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            tableEndSizeLabel.TextAlign = ContentAlignment.MiddleCenter;

            standpipePipingTable.Controls.Add(tableEndSizeLabel, 2, 0);

            var tableTypeLabel = new Label();
            tableTypeLabel.Name = "tableTypeLabel";
            tableTypeLabel.Text = "Type";
            tableTypeLabel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            tableTypeLabel.TextAlign = ContentAlignment.MiddleCenter;

            standpipePipingTable.Controls.Add(tableTypeLabel, 3, 0);

            var tableSchLabel = new Label();
            tableSchLabel.Name = "tableSchLabel";
            tableSchLabel.Text = "Sch.";
            tableSchLabel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            tableSchLabel.TextAlign = ContentAlignment.MiddleCenter;

            standpipePipingTable.Controls.Add(tableSchLabel, 4, 0);

            var tabletechLabel = new Label();
            tabletechLabel.Name = "tabletechLabel";
            tabletechLabel.Text = "Joining Techniques";
            tabletechLabel.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            tabletechLabel.TextAlign = ContentAlignment.MiddleCenter;

            standpipePipingTable.Controls.Add(tabletechLabel, 5, 0);
        }
    }
}
