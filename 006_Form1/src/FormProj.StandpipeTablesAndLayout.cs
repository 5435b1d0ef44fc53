/*
 * Builds and resizes the rows of two TableLayoutPanels, standpipePipingTable with six combo
 * columns and standpipeFittingTable with four, and prepares the form's layout when it loads. Each
 * combo is created in code, stored in a per-column array slot and placed in a table cell. addRow
 * methods append a row, add its combos and grow the table. removeRow methods strip the last row's
 * controls, clear selections held in the arrays, drop its row style and shrink the table.
 * FormProj_Load runs the transparency, sizing, hiding, tab-header and font steps first. It then
 * builds the title rows, positions the panels and picks the first entry in several designer
 * combos.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace Form1
{
    public partial class FormProj : Form
    {
        /// <summary>
        /// Creates the material combo for a piping row and puts it in column 0 of row x. It is the
        /// only combo in the piping row that is subscribed to a handler here, so a material
        /// selection is how the row's other columns get filled. The array slot comes from RowCount
        /// - 1, not from x. The two match when this is called from addRowStandpipePiping, which
        /// passes RowCount - 1.
        /// </summary>
        private void creatMaterialComboStandpipePiping(int x)
        {
            ComboBox combo = new ComboBox();
            combo.Name = "materialCombostandpipePiping" + x;
            combo.Items.Add("Ferrous");
            combo.Items.Add("Copper");
            combo.Items.Add("CPVC");
            combo.Items.Add("Brass");
            combo.Items.Add("Stainless Steel");
            // DropDownList limits input to the listed entries, so SelectedIndex or SelectedItem
            // always names one of these strings or nothing.
            combo.DropDownStyle = ComboBoxStyle.DropDownList;
            materialComboxStandpipePiping[standpipePipingTable.RowCount - 1] = combo;
            standpipePipingTable.Controls.Add(materialComboxStandpipePiping[standpipePipingTable.RowCount - 1], 0, x);
            materialComboxStandpipePiping[standpipePipingTable.RowCount - 1].SelectedIndexChanged += new EventHandler(rootCombo_SelectedIndexChangedStandpipePiping);
        }
        /// <summary>
        /// Size list for the start column, from 1" to 12" (13 entries). It is placed in column 1
        /// and stored at index x.
        /// </summary>
        private void creatStartSizeNo1ComboStandpipePiping(int x)
        {
            ComboBox combo = new ComboBox();
            combo.Name = "startSizeCombostandpipePiping" + x;
            combo.Items.Add("1\"");
            combo.Items.Add("1 1/4\"");
            combo.Items.Add("1 1/2\"");
            combo.Items.Add("2\"");
            combo.Items.Add("2 1/2\"");
            combo.Items.Add("3\"");
            combo.Items.Add("3 1/2\"");
            combo.Items.Add("4\"");
            combo.Items.Add("5\"");
            combo.Items.Add("6\"");
            combo.Items.Add("8\"");
            combo.Items.Add("10\"");
            combo.Items.Add("12\"");
            combo.DropDownStyle = ComboBoxStyle.DropDownList;
            startSizeCombosStandpipePiping[x] = combo;
            standpipePipingTable.Controls.Add(startSizeCombosStandpipePiping[x], 1, x);
        }
        /// <summary>
        /// End-size combo for column 2, with the same 13-entry list as the first start-size
        /// variant.
        /// </summary>
        private void creatEndSizeNo1ComboStandpipePiping(int x)
        {
            ComboBox combo = new ComboBox();
            combo.Name = "endSizeCombostandpipePiping" + x;
            combo.Items.Add("1\"");
            combo.Items.Add("1 1/4\"");
            combo.Items.Add("1 1/2\"");
            combo.Items.Add("2\"");
            combo.Items.Add("2 1/2\"");
            combo.Items.Add("3\"");
            combo.Items.Add("3 1/2\"");
            combo.Items.Add("4\"");
            combo.Items.Add("5\"");
            combo.Items.Add("6\"");
            combo.Items.Add("8\"");
            combo.Items.Add("10\"");
            combo.Items.Add("12\"");
            combo.DropDownStyle = ComboBoxStyle.DropDownList;
            endSizeCombosStandpipePiping[x] = combo;
            standpipePipingTable.Controls.Add(endSizeCombosStandpipePiping[x], 2, x);
        }
        /// <summary>
        /// Second start-size variant. Its list stops at 10", one entry shorter than the No1 list.
        /// It uses the same control name, array slot and cell as No1, so only one of the two should
        /// exist in a row at a time.
        /// </summary>
        private void creatStartSizeNo2ComboStandpipePiping(int x)
        {
            ComboBox combo = new ComboBox();
            combo.Name = "startSizeCombostandpipePiping" + x;
            combo.Items.Add("1\"");
            combo.Items.Add("1 1/4\"");
            combo.Items.Add("1 1/2\"");
            combo.Items.Add("2\"");
            combo.Items.Add("2 1/2\"");
            combo.Items.Add("3\"");
            combo.Items.Add("3 1/2\"");
            combo.Items.Add("4\"");
            combo.Items.Add("5\"");
            combo.Items.Add("6\"");
            combo.Items.Add("8\"");
            combo.Items.Add("10\"");
            combo.DropDownStyle = ComboBoxStyle.DropDownList;
            startSizeCombosStandpipePiping[x] = combo;
            standpipePipingTable.Controls.Add(startSizeCombosStandpipePiping[x], 1, x);
        }
        /// <summary>
        /// Second end-size variant, also ending at 10". It shares the name, array slot and column 2
        /// cell with creatEndSizeNo1ComboStandpipePiping.
        /// </summary>
        private void creatEndSizeNo2ComboStandpipePiping(int x)
        {
            ComboBox combo = new ComboBox();
            combo.Name = "endSizeCombostandpipePiping" + x;
            combo.Items.Add("1\"");
            combo.Items.Add("1 1/4\"");
            combo.Items.Add("1 1/2\"");
            combo.Items.Add("2\"");
            combo.Items.Add("2 1/2\"");
            combo.Items.Add("3\"");
            combo.Items.Add("3 1/2\"");
            combo.Items.Add("4\"");
            combo.Items.Add("5\"");
            combo.Items.Add("6\"");
            combo.Items.Add("8\"");
            combo.Items.Add("10\"");
            combo.DropDownStyle = ComboBoxStyle.DropDownList;
            endSizeCombosStandpipePiping[x] = combo;
            standpipePipingTable.Controls.Add(endSizeCombosStandpipePiping[x], 2, x);
        }
        /// <summary>
        /// Type combo offering Steel or Galvanized, placed in column 3 of row x.
        /// </summary>
        private void creatTypeNo1ComboStandpipePiping(int x)
        {
            ComboBox combo = new ComboBox();
            combo.Name = "typeComboNo1standpipePiping" + x;
            combo.Items.Add("Steel");
            combo.Items.Add("Galvanized");
            combo.DropDownStyle = ComboBoxStyle.DropDownList;
            typeCombosStandpipePiping[x] = combo;
            standpipePipingTable.Controls.Add(typeCombosStandpipePiping[x], 3, x);
        }
        /// <summary>
        /// Type combo offering K, L or M. It writes the same typeCombosStandpipePiping[x] slot and
        /// column 3 cell as the No1 variant, so the array keeps whichever type combo was created
        /// last for row x.
        /// </summary>
        private void creatTypeNo2ComboStandpipePiping(int x)
        {
            ComboBox combo = new ComboBox();
            combo.Name = "typeComboNo2standpipePiping" + x;
            combo.Items.Add("K");
            combo.Items.Add("L");
            combo.Items.Add("M");
            combo.DropDownStyle = ComboBoxStyle.DropDownList;
            typeCombosStandpipePiping[x] = combo;
            standpipePipingTable.Controls.Add(typeCombosStandpipePiping[x], 3, x);
        }
        /// <summary>
        /// Puts a combo with the numeric choices 7, 10, 30, 40 and 80 in column 4. Because of
        /// DropDownList, the selected item is one of these strings, not a number.
        /// </summary>
        private void creatSchComboStandpipePiping(int x)
        {
            ComboBox combo = new ComboBox();
            combo.Name = "schCombostandpipePiping" + x;
            combo.Items.Add("7");
            combo.Items.Add("10");
            combo.Items.Add("30");
            combo.Items.Add("40");
            combo.Items.Add("80");
            combo.DropDownStyle = ComboBoxStyle.DropDownList;
            schCombosStandpipePiping[x] = combo;
            standpipePipingTable.Controls.Add(schCombosStandpipePiping[x], 4, x);
        }
        /// <summary>
        /// Joining-method combo for the last piping column, column 5.
        /// </summary>
        private void creatTechComboStandpipePiping(int x)
        {
            ComboBox combo = new ComboBox();
            combo.Name = "techCombostandpipePiping" + x;
            combo.Items.Add("Welding");
            combo.Items.Add("Threaded");
            combo.Items.Add("Roll-grooved");
            combo.Items.Add("Cut-grooved");
            combo.DropDownStyle = ComboBoxStyle.DropDownList;
            techCombosStandpipePiping[x] = combo;
            standpipePipingTable.Controls.Add(techCombosStandpipePiping[x], 5, x);
        }
        /// <summary>
        /// Hides every combo in row x except the material combo. The material combo is recognised
        /// by the substring in its Name. Hidden combos stay in the table and in their arrays, so a
        /// later creat call for the same row adds a new control on top instead of replacing them.
        /// </summary>
        private void clearComboRowStandpipePiping(int x)
        {
            // GetCellPosition reports the row each control was added at, which is how this filter
            // selects the controls of row x.
            foreach (Control ctrl in standpipePipingTable.Controls.Cast<Control>().Where(ctrl => standpipePipingTable.GetCellPosition(ctrl).Row == x))
            {
                if (ctrl is ComboBox && !ctrl.Name.Contains("materialCombostandpipePiping"))
                {
                    ctrl.Visible = false;
                }
            }
        }
        /// <summary>
        /// Appends one piping row holding only a material combo. The other columns are expected to
        /// be filled later, when the material changes.
        /// </summary>
        private void addRowStandpipePiping()
        {
            // RowCount is raised first so that RowCount - 1 is the new row's index for both the
            // creat call and the height formula.
            standpipePipingTable.RowCount++;
            // One row style per row keeps RowStyles aligned with RowCount, which
            // removeRowStandpipePiping relies on when it removes the style at RowCount - 1.
            standpipePipingTable.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            creatMaterialComboStandpipePiping(standpipePipingTable.RowCount - 1);
            // Width is reset to 96% of the panel. The height grows by the current height divided
            // by the old row count. For example, height 60 with RowCount going from 2 to 3 gives
            // 60 + 60 / 2 = 90, and a 500-pixel panel gives width 480.
            standpipePipingTable.Size = new System.Drawing.Size(Convert.ToInt32(standpipePipingPanel.Width * 0.96), standpipePipingTable.Size.Height + standpipePipingTable.Size.Height / (standpipePipingTable.RowCount - 1));

        }
        /// <summary>
        /// Removes the last piping row. It takes the row's controls out of the table, clears the
        /// selection of the stored combos for that row index, drops the row style, lowers RowCount
        /// and shrinks the table by a fixed 30 pixels.
        /// </summary>
        private void removeRowStandpipePiping()
        {
            // The list is materialised with ToList before the loop, so removing controls does not
            // change the sequence being walked.
            List<Control> controlsInRow = standpipePipingTable.Controls.Cast<Control>()
                                        .Where(ctrl => standpipePipingTable.GetCellPosition(ctrl).Row == standpipePipingTable.RowCount - 1)
                                        .ToList();
            // Removing all controls in the row
            for (int i = controlsInRow.Count - 1; i >= 0; i--)
            {
                // Controls.Remove only detaches the control. The instance referenced from the
                // arrays still exists, so clearing its selection below still works.
                standpipePipingTable.Controls.Remove(controlsInRow[i]);
                // The position i in the collected list chooses which array's combo has its
                // selection cleared: 0 material, 1 start size, 2 end size, 3 type, 4 the column-4
                // combo, 5 the joining method. If the row has fewer controls, the higher branches
                // are never reached.
                if (i == 0)
                {
                    // Clearing a material combo that had a selection changes its index, which can
                    // raise SelectedIndexChanged and run the material handler with nothing
                    // selected.
                    materialComboxStandpipePiping[standpipePipingTable.RowCount - 1].SelectedIndex = -1;
                }
                if (i == 1)
                {
                    startSizeCombosStandpipePiping[standpipePipingTable.RowCount - 1].SelectedIndex = -1;
                }
                if (i == 2)
                {
                    endSizeCombosStandpipePiping[standpipePipingTable.RowCount - 1].SelectedIndex = -1;
                }
                if (i == 3)
                {
                    typeCombosStandpipePiping[standpipePipingTable.RowCount - 1].SelectedIndex = -1;
                }
                if (i == 4)
                {
                    schCombosStandpipePiping[standpipePipingTable.RowCount - 1].SelectedIndex = -1;
                }
                if (i == 5)
                {
                    techCombosStandpipePiping[standpipePipingTable.RowCount - 1].SelectedIndex = -1;
                }
            }

            // Remove the row style too
            standpipePipingTable.RowStyles.RemoveAt(standpipePipingTable.RowCount - 1);
            // RowCount is decremented only after the style at the old last index has been removed,
            // so both steps refer to the same row.
            standpipePipingTable.RowCount--;
            // Height drops by a fixed 30, not by the proportional amount addRowStandpipePiping
            // added. Width is set to 95% of the panel, where addRowStandpipePiping uses 96%.
            standpipePipingTable.Size = new System.Drawing.Size(Convert.ToInt32(standpipePipingPanel.Width * 0.95), standpipePipingTable.Size.Height - 30);
        }
        /// <summary>
        /// Fills row 0 of the fitting table with four centred header labels for columns 0 to 3.
        /// Anchoring to all four sides stretches each label over its whole cell, and MiddleCenter
        /// centres the text in it.
        /// </summary>
        private void creatTitleRowStandpipeFitting()
        {
            System.Windows.Forms.Label label1 = new System.Windows.Forms.Label();
            label1.Name = "materialChooseLabel";
            label1.Text = "material";
            label1.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            standpipeFittingTable.Controls.Add(label1, 0, 0);
            System.Windows.Forms.Label label2 = new System.Windows.Forms.Label();
            label2.Name = "tableStartSizeLabel";
            label2.Text = "Start Range";
            label2.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            standpipeFittingTable.Controls.Add(label2, 1, 0);
            System.Windows.Forms.Label label3 = new System.Windows.Forms.Label();
            label3.Name = "tableEndSizeLabel";
            label3.Text = "End Range";
            label3.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            standpipeFittingTable.Controls.Add(label3, 2, 0);
            System.Windows.Forms.Label label4 = new System.Windows.Forms.Label();
            label4.Name = "tableTypeLabel";
            label4.Text = "Type";
            label4.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            standpipeFittingTable.Controls.Add(label4, 3, 0);
        }
        /// <summary>
        /// Material combo for a fitting row, placed in column 0 and wired to the fitting material
        /// handler. As on the piping side, the array index is RowCount - 1, which equals x when
        /// called from addRowStandpipeFitting.
        /// </summary>
        private void creatMaterialComboStandpipeFitting(int x)
        {
            ComboBox combo = new ComboBox();
            combo.Name = "materialComboSytemFitting" + x;
            combo.Items.Add("Cast Iron");
            combo.Items.Add("Malleable Iron");
            combo.Items.Add("Steel");
            combo.Items.Add("Copper");
            combo.Items.Add("CPVC");
            combo.Items.Add("Bronze");
            combo.Items.Add("Stainless Steel");
            combo.DropDownStyle = ComboBoxStyle.DropDownList;
            materialComboxStandpipeFitting[standpipeFittingTable.RowCount - 1] = combo;
            standpipeFittingTable.Controls.Add(materialComboxStandpipeFitting[standpipeFittingTable.RowCount - 1], 0, x);
            materialComboxStandpipeFitting[standpipeFittingTable.RowCount - 1].SelectedIndexChanged += new EventHandler(rootCombo_SelectedIndexChangedStandpipeFitting);
        }
        /// <summary>
        /// Start-size combo for column 1 of a fitting row, from 1" to 12".
        /// </summary>
        private void creatStartSizeComboStandpipeFitting(int x)
        {
            ComboBox combo = new ComboBox();
            combo.Name = "startSizeComboSytemFitting" + x;
            combo.Items.Add("1\"");
            combo.Items.Add("1 1/4\"");
            combo.Items.Add("1 1/2\"");
            combo.Items.Add("2\"");
            combo.Items.Add("2 1/2\"");
            combo.Items.Add("3\"");
            combo.Items.Add("3 1/2\"");
            combo.Items.Add("4\"");
            combo.Items.Add("5\"");
            combo.Items.Add("6\"");
            combo.Items.Add("8\"");
            combo.Items.Add("10\"");
            combo.Items.Add("12\"");
            combo.DropDownStyle = ComboBoxStyle.DropDownList;
            startSizeCombosStandpipeFitting[x] = combo;
            standpipeFittingTable.Controls.Add(startSizeCombosStandpipeFitting[x], 1, x);
        }
        /// <summary>
        /// End-size combo for column 2 of a fitting row, with the same 13 sizes.
        /// </summary>
        private void creatEndSizeComboStandpipeFitting(int x)
        {
            ComboBox combo = new ComboBox();
            combo.Name = "endSizeComboSytemFitting" + x;
            combo.Items.Add("1\"");
            combo.Items.Add("1 1/4\"");
            combo.Items.Add("1 1/2\"");
            combo.Items.Add("2\"");
            combo.Items.Add("2 1/2\"");
            combo.Items.Add("3\"");
            combo.Items.Add("3 1/2\"");
            combo.Items.Add("4\"");
            combo.Items.Add("5\"");
            combo.Items.Add("6\"");
            combo.Items.Add("8\"");
            combo.Items.Add("10\"");
            combo.Items.Add("12\"");
            combo.DropDownStyle = ComboBoxStyle.DropDownList;
            endSizeCombosStandpipeFitting[x] = combo;
            standpipeFittingTable.Controls.Add(endSizeCombosStandpipeFitting[x], 2, x);
        }
        /// <summary>
        /// Fitting type combo with Threaded or Flanged. All five TypeNo variants share the control
        /// name, the typeCombosStandpipeFitting[x] slot and the column 3 cell, so the array holds
        /// the last one created for the row.
        /// </summary>
        private void creatTypeNo1ComboStandpipeFitting(int x)
        {
            ComboBox combo = new ComboBox();
            combo.Name = "typeComboSytemFitting" + x;
            combo.Items.Add("Threaded");
            combo.Items.Add("Flanged");
            combo.DropDownStyle = ComboBoxStyle.DropDownList;
            typeCombosStandpipeFitting[x] = combo;
            standpipeFittingTable.Controls.Add(typeCombosStandpipeFitting[x], 3, x);
        }
        /// <summary>
        /// Single-entry type combo that offers only Threaded.
        /// </summary>
        private void creatTypeNo2ComboStandpipeFitting(int x)
        {
            ComboBox combo = new ComboBox();
            combo.Name = "typeComboSytemFitting" + x;
            combo.Items.Add("Threaded");
            combo.DropDownStyle = ComboBoxStyle.DropDownList;
            typeCombosStandpipeFitting[x] = combo;
            standpipeFittingTable.Controls.Add(typeCombosStandpipeFitting[x], 3, x);
        }
        /// <summary>
        /// Five-entry type variant: Threaded, Buttweld, Flanged, Socket and Welded.
        /// </summary>
        private void creatTypeNo3ComboStandpipeFitting(int x)
        {
            ComboBox combo = new ComboBox();
            combo.Name = "typeComboSytemFitting" + x;
            combo.Items.Add("Threaded");
            combo.Items.Add("Buttweld");
            combo.Items.Add("Flanged");
            combo.Items.Add("Socket");
            combo.Items.Add("Welded");
            combo.DropDownStyle = ComboBoxStyle.DropDownList;
            typeCombosStandpipeFitting[x] = combo;
            standpipeFittingTable.Controls.Add(typeCombosStandpipeFitting[x], 3, x);
        }
        /// <summary>
        /// Single-entry type combo that offers only Solder Joint.
        /// </summary>
        private void creatTypeNo4ComboStandpipeFitting(int x)
        {
            ComboBox combo = new ComboBox();
            combo.Name = "typeComboSytemFitting" + x;
            combo.Items.Add("Solder Joint");
            combo.DropDownStyle = ComboBoxStyle.DropDownList;
            typeCombosStandpipeFitting[x] = combo;
            standpipeFittingTable.Controls.Add(typeCombosStandpipeFitting[x], 3, x);
        }
        /// <summary>
        /// Two-entry type combo with Threaded or Socket.
        /// </summary>
        private void creatTypeNo5ComboStandpipeFitting(int x)
        {
            ComboBox combo = new ComboBox();
            combo.Name = "typeComboSytemFitting" + x;
            combo.Items.Add("Threaded");
            combo.Items.Add("Socket");
            combo.DropDownStyle = ComboBoxStyle.DropDownList;
            typeCombosStandpipeFitting[x] = combo;
            standpipeFittingTable.Controls.Add(typeCombosStandpipeFitting[x], 3, x);
        }
        /// <summary>
        /// Hides every combo in fitting row x except the material combo, which is matched by the
        /// "materialComboSytemFitting" part of its name. Start and end size combos are hidden too,
        /// even though addRowStandpipeFitting creates them together with the material combo.
        /// </summary>
        private void clearComboRowStandpipeFitting(int x)
        {
            foreach (Control ctrl in standpipeFittingTable.Controls.Cast<Control>().Where(ctrl => standpipeFittingTable.GetCellPosition(ctrl).Row == x))
            {
                if (ctrl is ComboBox && !ctrl.Name.Contains("materialComboSytemFitting"))
                {
                    ctrl.Visible = false;
                }
            }
        }
        /// <summary>
        /// Appends a fitting row with material, start size and end size combos already in place.
        /// Only the type column is left for later.
        /// </summary>
        private void addRowStandpipeFitting()
        {
            standpipeFittingTable.RowCount++;
            standpipeFittingTable.RowStyles.Add(new RowStyle(SizeType.Percent, 100F));
            // All three calls receive RowCount - 1, the index of the row just added. This matches
            // the array index that creatMaterialComboStandpipeFitting computes on its own.
            creatMaterialComboStandpipeFitting(standpipeFittingTable.RowCount - 1);
            creatStartSizeComboStandpipeFitting(standpipeFittingTable.RowCount - 1);
            creatEndSizeComboStandpipeFitting(standpipeFittingTable.RowCount - 1);
            // Same growth rule as for piping rows: width 96% of standpipeFittingPanel, and height
            // plus height divided by the previous row count.
            standpipeFittingTable.Size = new System.Drawing.Size(Convert.ToInt32(standpipeFittingPanel.Width * 0.96), standpipeFittingTable.Size.Height + standpipeFittingTable.Size.Height / (standpipeFittingTable.RowCount - 1));

        }
        /// <summary>
        /// Removes the last fitting row in the same order as the piping version. The only
        /// difference is that positions 0 to 3 map to material, start size, end size and type.
        /// </summary>
        private void removeRowStandpipeFitting()
        {
            List<Control> controlsInRow = standpipeFittingTable.Controls.Cast<Control>()
                                        .Where(ctrl => standpipeFittingTable.GetCellPosition(ctrl).Row == standpipeFittingTable.RowCount - 1)
                                        .ToList();
            // Removing all controls in the row
            for (int i = controlsInRow.Count - 1; i >= 0; i--)
            {
                // The removed control is not disposed, so the array entries still point at it when
                // their selection is cleared.
                standpipeFittingTable.Controls.Remove(controlsInRow[i]);
                if (i == 0)
                {
                    materialComboxStandpipeFitting[standpipeFittingTable.RowCount - 1].SelectedIndex = -1;
                }
                if (i == 1)
                {
                    startSizeCombosStandpipeFitting[standpipeFittingTable.RowCount - 1].SelectedIndex = -1;
                }
                if (i == 2)
                {
                    endSizeCombosStandpipeFitting[standpipeFittingTable.RowCount - 1].SelectedIndex = -1;
                }
                if (i == 3)
                {
                    typeCombosStandpipeFitting[standpipeFittingTable.RowCount - 1].SelectedIndex = -1;
                }
            }

            // Remove the row style too
            standpipeFittingTable.RowStyles.RemoveAt(standpipeFittingTable.RowCount - 1);
            standpipeFittingTable.RowCount--;
            // Width is taken from systemFittingPanel rather than from the panel that
            // addRowStandpipeFitting measures, and the height shrinks by a fixed 30.
            standpipeFittingTable.Size = new System.Drawing.Size(Convert.ToInt32(systemFittingPanel.Width * 0.95), standpipeFittingTable.Size.Height - 30);
        }

        /// <summary>
        /// Gives the listed labels, panels, group boxes, radio buttons and hintBox a transparent
        /// background so whatever is behind them shows through. scopeButton is the one exception:
        /// it gets GhostWhite.
        /// </summary>
        private void backTransparentor()
        {

            fontstyleLabel.BackColor = Color.Transparent;
            fontheight1Label.BackColor = Color.Transparent;
            fontheight2Label.BackColor = Color.Transparent;
            fontheight3Label.BackColor = Color.Transparent;
            fontheight4Label.BackColor = Color.Transparent;
            fontcolorLabel.BackColor = Color.Transparent;

            systemPipingLabel.BackColor = Color.Transparent;
            systemFittingLabel.BackColor = Color.Transparent;

            codesAndStandards1GroupBox.BackColor = Color.Transparent;
            groupBox6.BackColor = Color.Transparent;
            dateLabel.BackColor = Color.Transparent;
            notes2Label.BackColor = Color.Transparent;

            buildingPanel.BackColor = Color.Transparent;
            scopeButton.BackColor = Color.GhostWhite;
            scopePanel.BackColor = Color.Transparent;
            groupBox5.BackColor = Color.Transparent;
            standpipePanel.BackColor = Color.Transparent;
            SprinklerDesignCriteriaGroupBox.BackColor = Color.Transparent;


            hintBox.BackColor = Color.Transparent;
            label134.BackColor = Color.Transparent;
            metricRadio.BackColor = Color.Transparent;
            imperialRadio.BackColor = Color.Transparent;
        }
        /// <summary>
        /// Applies fixed sizes and positions. Each hazard panel gets width 310 and the group box's
        /// current height, and the group box itself is then set to 252 by 293. FormProj_Load later
        /// overrides the hazard panel sizes and several of these locations, so changes here may not
        /// show.
        /// </summary>
        private void setPanelsSizeAndLocation()
        {
            resindentialPanel.Size = new System.Drawing.Size(310, SprinklerDesignCriteriaGroupBox.Height);
            lightHazardPanel.Size = new System.Drawing.Size(310, SprinklerDesignCriteriaGroupBox.Height);
            ordinaryHazard1Panel.Size = new System.Drawing.Size(310, SprinklerDesignCriteriaGroupBox.Height);
            ordinaryHazard2Panel.Size = new System.Drawing.Size(310, SprinklerDesignCriteriaGroupBox.Height);
            extraHazard1Panel.Size = new System.Drawing.Size(310, SprinklerDesignCriteriaGroupBox.Height);
            extraHazard2Panel.Size = new System.Drawing.Size(310, SprinklerDesignCriteriaGroupBox.Height);

            standpipePanel.Size = new System.Drawing.Size(567, 325);


            SprinklerDesignCriteriaGroupBox.Size = new System.Drawing.Size(252, 293);


            buildingPanel.Location = new System.Drawing.Point(13, 33);
            // Places the standpipe material panel exactly on top of the sprinkler material panel,
            // so the two share one spot and are meant to be shown one at a time.
            standpipeMaterialPanel.Location = new System.Drawing.Point(sprinklerMaterialPanel.Location.X, sprinklerMaterialPanel.Location.Y);
            SprinklerDesignCriteriaGroupBox.Location = new System.Drawing.Point(12, 40);
            codesAndStandards1GroupBox.Location = new System.Drawing.Point(12, 40);
            standpipePanel.Location = new System.Drawing.Point(4, 29);


        }
        /// <summary>
        /// Hides the building panel, the six hazard panels, the design-criteria group box and the
        /// standpipe panel, so the form opens with none of them showing.
        /// </summary>
        private void invisiblePanels()
        {

            buildingPanel.Visible = false;

            resindentialPanel.Visible = false;
            lightHazardPanel.Visible = false;
            ordinaryHazard1Panel.Visible = false;
            ordinaryHazard2Panel.Visible = false;
            extraHazard1Panel.Visible = false;
            extraHazard2Panel.Visible = false;
            SprinklerDesignCriteriaGroupBox.Visible = false;
            standpipePanel.Visible = false;
        }
        /// <summary>
        /// FlatButtons together with a fixed item size of 0 by 1 shrinks the tab headers until they
        /// are practically invisible. The tab pages can then only be switched by setting the
        /// selected tab from code.
        /// </summary>
        private void removeMainTabControll()
        {
            this.mainTabControl.Appearance = TabAppearance.FlatButtons;
            this.mainTabControl.ItemSize = new Size(0, 1);
            this.mainTabControl.SizeMode = TabSizeMode.Fixed;
        }
        /// <summary>
        /// Fills the font combo with the name of every font family installed on the machine, in the
        /// order InstalledFontCollection returns them.
        /// </summary>
        private void loadFonts()
        {
            System.Drawing.Text.InstalledFontCollection installedFontCollection = new System.Drawing.Text.InstalledFontCollection();
            foreach (System.Drawing.FontFamily font in installedFontCollection.Families)
            {
                fontstyleComboBox.Items.Add(font.Name);
            }
        }

        /// <summary>
        /// Prepares the form in a fixed order. It first does transparency, sizing, hiding, tab
        /// headers and the font list. Then it builds the four title rows and positions the hazard
        /// panels and group boxes. Last, it selects the first entry of six designer combos.
        /// </summary>
        private void FormProj_Load(object sender, EventArgs e)
        {

            // تنظیم KeyPreview به true برای فرم
            this.KeyPreview = true;
            // setPanelsSizeAndLocation must run before the hazard panels are positioned below,
            // because it sets the group box location and size that their X coordinate is computed
            // from.
            backTransparentor();
            setPanelsSizeAndLocation();
            invisiblePanels();
            removeMainTabControll();
            loadFonts();
            // Any exception from choosing Arial is swallowed, so a font that cannot be selected
            // does not stop the form from loading.
            try
            {
                fontstyleComboBox.SelectedItem = "Arial";
            }
            catch
            {

            }
            // The two system title-row builders are defined elsewhere in the class. They run
            // before their tables get any data rows, so the headers occupy row 0.
            creatTitleRowSystemPiping();
            creatTitleRowSystemFitting();
            creatTitleRowStandpipePiping();
            creatTitleRowStandpipeFitting();

            // AutoSize lets the group box and standpipe panel grow to fit their contents, so their
            // Width and Height read below may differ from the values just assigned.
            SprinklerDesignCriteriaGroupBox.AutoSize = true;
            standpipePanel.AutoSize = true;
            resindentialPanel.AutoScroll = true;
            // Each hazard panel sits 10 pixels to the right of the design-criteria group box at
            // the same Y. With location (12, 40) and width 252, that gives X 12 + 252 + 10 = 274
            // and Y 40. The Y is read before the group box is moved further down below.
            resindentialPanel.Location = new System.Drawing.Point(
                SprinklerDesignCriteriaGroupBox.Location.X + SprinklerDesignCriteriaGroupBox.Width + 10, SprinklerDesignCriteriaGroupBox.Location.Y);
            lightHazardPanel.Location = new System.Drawing.Point(
                SprinklerDesignCriteriaGroupBox.Location.X + SprinklerDesignCriteriaGroupBox.Width + 10, SprinklerDesignCriteriaGroupBox.Location.Y);
            ordinaryHazard1Panel.Location = new System.Drawing.Point(
                SprinklerDesignCriteriaGroupBox.Location.X + SprinklerDesignCriteriaGroupBox.Width + 10, SprinklerDesignCriteriaGroupBox.Location.Y);
            ordinaryHazard2Panel.Location = new System.Drawing.Point(
                SprinklerDesignCriteriaGroupBox.Location.X + SprinklerDesignCriteriaGroupBox.Width + 10, SprinklerDesignCriteriaGroupBox.Location.Y);
            extraHazard1Panel.Location = new System.Drawing.Point(
                SprinklerDesignCriteriaGroupBox.Location.X + SprinklerDesignCriteriaGroupBox.Width + 10, SprinklerDesignCriteriaGroupBox.Location.Y);
            extraHazard2Panel.Location = new System.Drawing.Point(
                SprinklerDesignCriteriaGroupBox.Location.X + SprinklerDesignCriteriaGroupBox.Width + 10, SprinklerDesignCriteriaGroupBox.Location.Y);

            // The hazard panel widths follow the residentialno1 control plus 15 pixels, which
            // replaces the 310 set in setPanelsSizeAndLocation.
            resindentialPanel.Size = new System.Drawing.Size(residentialno1.Width + 15, SprinklerDesignCriteriaGroupBox.Height);
            lightHazardPanel.Size = new System.Drawing.Size(residentialno1.Width + 15, SprinklerDesignCriteriaGroupBox.Height);
            ordinaryHazard1Panel.Size = new System.Drawing.Size(residentialno1.Width + 15, SprinklerDesignCriteriaGroupBox.Height);
            ordinaryHazard2Panel.Size = new System.Drawing.Size(residentialno1.Width + 15, SprinklerDesignCriteriaGroupBox.Height);
            extraHazard1Panel.Size = new System.Drawing.Size(residentialno1.Width + 15, SprinklerDesignCriteriaGroupBox.Height);
            extraHazard2Panel.Size = new System.Drawing.Size(residentialno1.Width + 15, SprinklerDesignCriteriaGroupBox.Height);

            // Leaves a gap of 40% of a button's height below that button. For a button at Y 5 that
            // is 30 tall: 5 + 30 + 12 = 47. The standpipe panel uses 20% instead, so it sits
            // closer to SprinklerButton.
            buildingPanel.Location = new System.Drawing.Point(
                buildingPanel.Location.X, scopeButton.Location.Y + scopeButton.Size.Height + Convert.ToInt32(scopeButton.Size.Height * 0.4));
            codesAndStandards1GroupBox.Location = new System.Drawing.Point(
                codesAndStandards1GroupBox.Location.X, SprinklerButton.Location.Y + SprinklerButton.Size.Height + Convert.ToInt32(SprinklerButton.Size.Height * 0.4));
            SprinklerDesignCriteriaGroupBox.Location = new System.Drawing.Point(
                SprinklerDesignCriteriaGroupBox.Location.X, SprinklerButton.Location.Y + SprinklerButton.Size.Height + Convert.ToInt32(SprinklerButton.Size.Height * 0.4));
            standpipePanel.Location = new System.Drawing.Point(
               standpipePanel.Location.X, SprinklerButton.Location.Y + SprinklerButton.Size.Height + Convert.ToInt32(SprinklerButton.Size.Height * 0.2));

            // Setting SelectedIndex to 0 needs each of these combos to already hold at least one
            // item from the designer. An empty combo would throw here and abort the rest of the
            // load.
            NFPA13ComboBox.SelectedIndex = 0;
            NFPA13DComboBox.SelectedIndex = 0;
            NFPA13RComboBox.SelectedIndex = 0;
            intBuildingCodeComboBox.SelectedIndex = 0;
            standpipeNFPA13ComboBox.SelectedIndex = 0;
            standpipeintBuildingCodeComboBox.SelectedIndex = 0;
            
            
        }

        /// <summary>
        /// Shows groupBox4 only while the checkbox is checked. Unchecking it also unchecks all
        /// three radio buttons, so no option from the hidden group stays selected.
        /// </summary>
        private void preactionCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            groupBox4.Visible = preactionCheckBox.Checked;
            if (!preactionCheckBox.Checked)
            {
                singleRadio.Checked = false;
                doubleRadio.Checked = false;
                nonRadio.Checked = false;
            }
        }
        /// <summary>
        /// Sets the background of six panels and their six buttons to transparent. This clears any
        /// colour currently marking one of them.
        /// </summary>
        private void clear_panels()
        {
            projectPanel.BackColor = Color.Transparent;
            systemPanel.BackColor = Color.Transparent;
            waterSupplyPanel.BackColor = Color.Transparent;
            materialsPanel.BackColor = Color.Transparent;
            extraNotesPanel.BackColor = Color.Transparent;
            settingPanel.BackColor = Color.Transparent;

            projectButton.BackColor = Color.Transparent;
            systemButton.BackColor = Color.Transparent;
            waterSupplyButton.BackColor = Color.Transparent;
            materialsButton.BackColor = Color.Transparent;
            extraNotesButton.BackColor = Color.Transparent;
            
            settingButton.BackColor = Color.Transparent;
            
        }
    }
}
