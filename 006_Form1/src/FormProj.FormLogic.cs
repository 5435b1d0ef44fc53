/*
 * Event handlers for a multi-page project form. Buttons swap which panels and group boxes are
 * visible, marking the active button GhostWhite and the other Silver. Text boxes show gray
 * placeholder text while empty, and hazard counters decide which design-criteria rows appear. A
 * shared flag, nextbutton, records whether the user has moved from the codes-and-standards page to
 * the sprinkler design-criteria page: standardsNextButton_Click sets it,
 * sprinklerPreviousButton_Click clears it, and the radio and counter handlers show hazard panels
 * only while it is true. Piping and fitting tables grow or shrink to match their numeric counters,
 * and a row's follow-up combos are rebuilt whenever its root combo changes, with the row found
 * from the digits in that combo's name.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Linq;
using System.IO;
using Color = System.Drawing.Color;






// Please do not change the namespace.
namespace Form1
{
    public partial class FormProj : System.Windows.Forms.Form
    {

        #region FormLogic
        /// <summary>
        /// Shows the building panel in place of the scope panel. The GhostWhite background marks
        /// the selected button and Silver the other, the same convention every paired button in
        /// this form uses.
        /// </summary>
        private void buildingButton_Click(object sender, EventArgs e)
        {
            this.scopeButton.BackColor = Color.Silver;
            this.buildingButton.BackColor = Color.GhostWhite;
            this.scopePanel.Visible = false;
            this.buildingPanel.Visible = true;
        }
        /// <summary>
        /// Mirror of buildingButton_Click. Both handlers set all four properties, so after either
        /// click exactly one of the two panels is visible.
        /// </summary>
        private void scopeButton_Click(object sender, EventArgs e)
        {
            this.scopeButton.BackColor = Color.GhostWhite;
            this.buildingButton.BackColor = Color.Silver;
            this.buildingPanel.Visible = false;
            this.scopePanel.Visible = true;
        }

        //for design criteria
        private void dateTextBox_Enter(object sender, EventArgs e)
        {
            // Gray fore colour is the only marker that the box still holds its placeholder, so the
            // test is on colour rather than text; a user who typed "Day" in black keeps it. This
            // handler works on dateDayTextBox.
            if (this.dateDayTextBox.ForeColor == System.Drawing.Color.Gray)
            {
                // The box is cleared before switching to black, so the user starts typing into an
                // empty box in normal text colour.
                this.dateDayTextBox.Text = "";
                this.dateDayTextBox.ForeColor = System.Drawing.Color.Black;
            }
        }
        private void dateTextBox_Leave(object sender, EventArgs e)
        {
            // The placeholder comes back only for a box that is black and empty, so typed text is
            // kept and a box already showing its gray placeholder is left alone.
            if (this.dateDayTextBox.ForeColor == System.Drawing.Color.Black && this.dateDayTextBox.Text == "")
            {
                // Text and gray colour are set together because the Enter handler relies on the
                // gray colour to know this text may be cleared.
                this.dateDayTextBox.Text = "Day";
                this.dateDayTextBox.ForeColor = System.Drawing.Color.Gray;
            }
        }
        private void dateMonthTextBox_Enter(object sender, EventArgs e)
        {
            // Same placeholder pattern as the day box, applied to dateMonthTextBox with "Month" as
            // its placeholder.
            if (this.dateMonthTextBox.ForeColor == System.Drawing.Color.Gray)
            {
                this.dateMonthTextBox.Text = "";
                this.dateMonthTextBox.ForeColor = System.Drawing.Color.Black;
            }
        }
        private void dateMonthTextBox_Leave(object sender, EventArgs e)
        {
            if (this.dateMonthTextBox.ForeColor == System.Drawing.Color.Black && this.dateMonthTextBox.Text == "")
            {
                this.dateMonthTextBox.Text = "Month";
                this.dateMonthTextBox.ForeColor = System.Drawing.Color.Gray;
            }
        }
        private void dateYearTextBox_Enter(object sender, EventArgs e)
        {
            // Same placeholder pattern, applied to dateYearTextBox with "Year".
            if (this.dateYearTextBox.ForeColor == System.Drawing.Color.Gray)
            {
                this.dateYearTextBox.Text = "";
                this.dateYearTextBox.ForeColor = System.Drawing.Color.Black;
            }
        }
        private void dateYearTextBox_Leave(object sender, EventArgs e)
        {
            if (this.dateYearTextBox.ForeColor == System.Drawing.Color.Black && this.dateYearTextBox.Text == "")
            {
                this.dateYearTextBox.Text = "Year";
                this.dateYearTextBox.ForeColor = System.Drawing.Color.Gray;
            }
        }
        private void streetLocationTextBox_Enter(object sender, EventArgs e)
        {
            // The street, city and state boxes follow the same Enter/Leave pair: gray means
            // placeholder, black means user text.
            if (this.streetLocationTextBox.ForeColor == System.Drawing.Color.Gray)
            {
                this.streetLocationTextBox.Text = "";
                this.streetLocationTextBox.ForeColor = System.Drawing.Color.Black;
            }
        }
        private void streetLocationTextBox_Leave(object sender, EventArgs e)
        {
            // For example, a user deletes their street text and tabs away: the box is black and
            // empty, so "Street" returns in gray.
            if (this.streetLocationTextBox.ForeColor == System.Drawing.Color.Black && this.streetLocationTextBox.Text == "")
            {
                this.streetLocationTextBox.Text = "Street";
                this.streetLocationTextBox.ForeColor = System.Drawing.Color.Gray;
            }
        }
        private void cityLocationTextBox_Enter(object sender, EventArgs e)
        {
            if (this.cityLocationTextBox.ForeColor == System.Drawing.Color.Gray)
            {
                this.cityLocationTextBox.Text = "";
                this.cityLocationTextBox.ForeColor = System.Drawing.Color.Black;
            }
        }
        private void cityLocationTextBox_Leave(object sender, EventArgs e)
        {
            if (this.cityLocationTextBox.ForeColor == System.Drawing.Color.Black && this.cityLocationTextBox.Text == "")
            {
                this.cityLocationTextBox.Text = "City";
                this.cityLocationTextBox.ForeColor = System.Drawing.Color.Gray;
            }
        }
        private void stateLocationTextBox_Enter(object sender, EventArgs e)
        {
            if (this.stateLocationTextBox.ForeColor == System.Drawing.Color.Gray)
            {
                this.stateLocationTextBox.Text = "";
                this.stateLocationTextBox.ForeColor = System.Drawing.Color.Black;
            }
        }
        private void stateLocationTextBox_Leave(object sender, EventArgs e)
        {
            if (this.stateLocationTextBox.ForeColor == System.Drawing.Color.Black && this.stateLocationTextBox.Text == "")
            {
                this.stateLocationTextBox.Text = "State";
                this.stateLocationTextBox.ForeColor = System.Drawing.Color.Gray;
            }
        }


        private void residentialRadio_CheckedChanged(object sender, EventArgs e)
        {
            // A hazard panel is shown only when its radio is checked and nextbutton is true, that
            // is, while the design-criteria page is open. On the codes page the panel stays hidden
            // even when checked, and unchecking takes the else branch and hides it.
            if (residentialRadio.Checked == true && nextbutton == true)
            {
                this.resindentialPanel.Visible = true;
            }
            else
            {
                this.resindentialPanel.Visible = false;
            }
        }
        private void lightHazardRadio_CheckedChanged(object sender, EventArgs e)
        {
            // Same rule as residentialRadio_CheckedChanged, for the light hazard panel.
            if (lightHazardRadio.Checked == true && nextbutton == true)
            {
                this.lightHazardPanel.Visible = true;
            }
            else
            {
                this.lightHazardPanel.Visible = false;
            }
        }
        private void ordinaryHazard1Radio_CheckedChanged(object sender, EventArgs e)
        {
            // Same rule, for ordinaryHazard1Panel; the handlers for ordinary hazard 2 and both
            // extra hazards below repeat it for their own panels.
            if (ordinaryHazard1Radio.Checked == true && nextbutton == true)
            {
                this.ordinaryHazard1Panel.Visible = true;
            }
            else
            {
                this.ordinaryHazard1Panel.Visible = false;
            }
        }

        private void ordinaryHazard2Radio_CheckedChanged(object sender, EventArgs e)
        {
            if (ordinaryHazard2Radio.Checked == true && nextbutton == true)
            {
                this.ordinaryHazard2Panel.Visible = true;
            }
            else
            {
                this.ordinaryHazard2Panel.Visible = false;
            }
        }
        private void extraHazard1Radio_CheckedChanged(object sender, EventArgs e)
        {
            if (extraHazard1Radio.Checked == true && nextbutton == true)
            {
                this.extraHazard1Panel.Visible = true;
            }
            else
            {
                this.extraHazard1Panel.Visible = false;
            }
        }
        private void extraHazard2Radio_CheckedChanged(object sender, EventArgs e)
        {
            if (extraHazard2Radio.Checked == true && nextbutton == true)
            {
                this.extraHazard2Panel.Visible = true;
            }
            else
            {
                this.extraHazard2Panel.Visible = false;
            }
        }



        /// <summary>
        /// Ties the residential count to its radio, panel and row controls. numericUpDown1 through
        /// numericUpDown6 each do this for one hazard class.
        /// </summary>
        private void numericUpDown1_ValueChanged(object sender, EventArgs e)
        {
            // A count of zero disables and unchecks the radio, so that class cannot be selected
            // while nothing is counted for it.
            if (numericUpDown1.Value == 0)
            {
                residentialRadio.Enabled = false;
                // The panel is hidden directly here, so it ends hidden whatever nextbutton holds.
                resindentialPanel.Visible = false;
                residentialRadio.Checked = false;
            }
            else
            {
                // The radio is enabled before it is checked, since a disabled radio would not
                // reflect the selection to the user.
                residentialRadio.Enabled = true;
                // Showing the panel depends on nextbutton, the same rule
                // residentialRadio_CheckedChanged uses, so the counter and the radio agree on
                // visibility.
                if (nextbutton == true)
                {
                    resindentialPanel.Visible = true;
                }
                residentialRadio.Checked = true;
            }

            // Rows residentialno1 to residentialno3 are shown up to the count; a value of 2 shows
            // no1 and no2 and hides no3. For 0 or any value above 3 none of these branches runs,
            // so the three rows keep their earlier visibility.
            if (numericUpDown1.Value == 1)
            {
                residentialno1.Visible = true;
                residentialno2.Visible = false;
                residentialno3.Visible = false;
            }

            else if (numericUpDown1.Value == 2)
            {
                residentialno1.Visible = true;
                residentialno2.Visible = true;
                residentialno3.Visible = false;
            }
            else if (numericUpDown1.Value == 3)
            {
                residentialno1.Visible = true;
                residentialno2.Visible = true;
                residentialno3.Visible = true;
            }
        }
        /// <summary>
        /// Same pattern as numericUpDown1_ValueChanged, for the light hazard radio, panel and rows.
        /// </summary>
        private void numericUpDown2_ValueChanged(object sender, EventArgs e)
        {
            if (numericUpDown2.Value == 0)
            {
                lightHazardRadio.Enabled = false;
                lightHazardPanel.Visible = false;
                lightHazardRadio.Checked = false;
            }
            else
            {
                lightHazardRadio.Enabled = true;
                if (nextbutton == true)
                {
                    lightHazardPanel.Visible = true;
                }
                lightHazardRadio.Checked = true;
            }

            if (numericUpDown2.Value == 1)
            {
                lightHazardno1.Visible = true;
                lightHazardno2.Visible = false;
                lightHazardno3.Visible = false;
            }

            else if (numericUpDown2.Value == 2)
            {
                lightHazardno1.Visible = true;
                lightHazardno2.Visible = true;
                lightHazardno3.Visible = false;
            }
            else if (numericUpDown2.Value == 3)
            {
                lightHazardno1.Visible = true;
                lightHazardno2.Visible = true;
                lightHazardno3.Visible = true;
            }
        }
        /// <summary>
        /// Same pattern, for ordinary hazard 1.
        /// </summary>
        private void numericUpDown3_ValueChanged(object sender, EventArgs e)
        {
            if (numericUpDown3.Value == 0)
            {
                ordinaryHazard1Radio.Enabled = false;
                ordinaryHazard1Panel.Visible = false;
                ordinaryHazard1Radio.Checked = false;
            }
            else
            {
                ordinaryHazard1Radio.Enabled = true;
                if (nextbutton == true)
                {
                    ordinaryHazard1Panel.Visible = true;
                }
                ordinaryHazard1Radio.Checked = true;
            }

            if (numericUpDown3.Value == 1)
            {
                ordinaryHazard1no1.Visible = true;
                ordinaryHazard1no2.Visible = false;
                ordinaryHazard1no3.Visible = false;
            }

            else if (numericUpDown3.Value == 2)
            {
                ordinaryHazard1no1.Visible = true;
                ordinaryHazard1no2.Visible = true;
                ordinaryHazard1no3.Visible = false;
            }
            else if (numericUpDown3.Value == 3)
            {
                ordinaryHazard1no1.Visible = true;
                ordinaryHazard1no2.Visible = true;
                ordinaryHazard1no3.Visible = true;
            }

        }
        /// <summary>
        /// Same pattern, for ordinary hazard 2.
        /// </summary>
        private void numericUpDown4_ValueChanged(object sender, EventArgs e)
        {
            if (numericUpDown4.Value == 0)
            {
                ordinaryHazard2Radio.Enabled = false;
                ordinaryHazard2Panel.Visible = false;
                ordinaryHazard2Radio.Checked = false;
            }
            else
            {
                ordinaryHazard2Radio.Enabled = true;
                if (nextbutton == true)
                {
                    ordinaryHazard2Panel.Visible = true;
                }
                ordinaryHazard2Radio.Checked = true;
            }

            if (numericUpDown4.Value == 1)
            {
                ordinaryHazard2no1.Visible = true;
                ordinaryHazard2no2.Visible = false;
                ordinaryHazard2no3.Visible = false;
            }

            else if (numericUpDown4.Value == 2)
            {
                ordinaryHazard2no1.Visible = true;
                ordinaryHazard2no2.Visible = true;
                ordinaryHazard2no3.Visible = false;
            }
            else if (numericUpDown4.Value == 3)
            {
                ordinaryHazard2no1.Visible = true;
                ordinaryHazard2no2.Visible = true;
                ordinaryHazard2no3.Visible = true;
            }
        }
        /// <summary>
        /// Same pattern, for extra hazard 1.
        /// </summary>
        private void numericUpDown5_ValueChanged(object sender, EventArgs e)
        {
            if (numericUpDown5.Value == 0)
            {
                extraHazard1Radio.Enabled = false;
                extraHazard1Panel.Visible = false;
                extraHazard1Radio.Checked = false;
            }
            else
            {
                extraHazard1Radio.Enabled = true;
                if (nextbutton == true)
                {
                    extraHazard1Panel.Visible = true;
                }
                extraHazard1Radio.Checked = true;
            }

            if (numericUpDown5.Value == 1)
            {
                extraHazard1no1.Visible = true;
                extraHazard1no2.Visible = false;
                extraHazard1no3.Visible = false;
            }

            else if (numericUpDown5.Value == 2)
            {
                extraHazard1no1.Visible = true;
                extraHazard1no2.Visible = true;
                extraHazard1no3.Visible = false;
            }
            else if (numericUpDown5.Value == 3)
            {
                extraHazard1no1.Visible = true;
                extraHazard1no2.Visible = true;
                extraHazard1no3.Visible = true;
            }
        }
        /// <summary>
        /// Same pattern, for extra hazard 2.
        /// </summary>
        private void numericUpDown6_ValueChanged(object sender, EventArgs e)
        {
            if (numericUpDown6.Value == 0)
            {
                extraHazard2Radio.Enabled = false;
                extraHazard2Panel.Visible = false;
                extraHazard2Radio.Checked = false;
            }
            else
            {
                extraHazard2Radio.Enabled = true;
                if (nextbutton == true)
                {
                    extraHazard2Panel.Visible = true;
                }
                extraHazard2Radio.Checked = true;
            }

            if (numericUpDown6.Value == 1)
            {
                extraHazard2no1.Visible = true;
                extraHazard2no2.Visible = false;
                extraHazard2no3.Visible = false;
            }

            else if (numericUpDown6.Value == 2)
            {
                extraHazard2no1.Visible = true;
                extraHazard2no2.Visible = true;
                extraHazard2no3.Visible = false;
            }
            else if (numericUpDown6.Value == 3)
            {
                extraHazard2no1.Visible = true;
                extraHazard2no2.Visible = true;
                extraHazard2no3.Visible = true;
            }
        }
        /// <summary>
        /// The storage count only enables and checks storageRadio; unlike the six hazard counters
        /// it has no panel or rows to update.
        /// </summary>
        private void numericUpDown7_ValueChanged(object sender, EventArgs e)
        {
            if (numericUpDown7.Value == 0)
            {
                storageRadio.Enabled = false;
                storageRadio.Checked = false;
            }
            else
            {
                storageRadio.Enabled = true;
                storageRadio.Checked = true;
            }
        }
        /// <summary>
        /// Moves from codes and standards to the design-criteria page.
        /// </summary>
        private void standardsNextButton_Click(object sender, EventArgs e)
        {

            this.codesAndStandards1GroupBox.Visible = false;
            this.SprinklerDesignCriteriaGroupBox.Visible = true;
            // Each panel's visibility is computed from its radio and counter, so a panel appears
            // only for a checked class with a count above zero. For example, lightHazardRadio
            // checked with numericUpDown2 at 0 leaves lightHazardPanel hidden.
            this.resindentialPanel.Visible = ((residentialRadio.Checked) && numericUpDown1.Value > 0) ? true : false;
            this.lightHazardPanel.Visible = ((lightHazardRadio.Checked) && numericUpDown2.Value > 0) ? true : false;
            this.ordinaryHazard1Panel.Visible = ((ordinaryHazard1Radio.Checked) && numericUpDown3.Value > 0) ? true : false;
            this.ordinaryHazard2Panel.Visible = ((ordinaryHazard2Radio.Checked) && numericUpDown4.Value > 0) ? true : false;
            this.extraHazard1Panel.Visible = ((extraHazard1Radio.Checked) && numericUpDown5.Value > 0) ? true : false;
            this.extraHazard2Panel.Visible = ((extraHazard2Radio.Checked) && numericUpDown6.Value > 0) ? true : false;
            // Set after the page switch so later radio and counter changes show panels at once.
            // SprinklerButton_Click also reads this flag to return to this page.
            nextbutton = true;

        }
        /// <summary>
        /// Every hazard panel is hidden along with the group box, since the panels keep their own
        /// visibility otherwise. Clearing nextbutton stops the radio and counter handlers from
        /// showing panels on the codes page.
        /// </summary>
        private void sprinklerPreviousButton_Click(object sender, EventArgs e)
        {
            this.resindentialPanel.Visible = false;
            this.lightHazardPanel.Visible = false;
            this.ordinaryHazard1Panel.Visible = false;
            this.ordinaryHazard2Panel.Visible = false;
            this.extraHazard1Panel.Visible = false;
            this.extraHazard2Panel.Visible = false;
            this.SprinklerDesignCriteriaGroupBox.Visible = false;
            this.codesAndStandards1GroupBox.Visible = true;
            nextbutton = false;
        }

        /// <summary>
        /// Returns to the sprinkler page that was open last. With nextbutton false that is the
        /// codes page; otherwise standardsNextButton_Click is called directly, which recomputes
        /// panel visibility and leaves nextbutton true.
        /// </summary>
        private void SprinklerButton_Click(object sender, EventArgs e)
        {
            this.SprinklerButton.BackColor = Color.GhostWhite;
            this.StandpipeButton.BackColor = Color.Silver;
            this.standpipePanel.Visible = false;
            if (nextbutton == false)
            {
                this.codesAndStandards1GroupBox.Visible = true;
            }
            else
            {
                standardsNextButton_Click(standardsNextButton, EventArgs.Empty);
            }
        }
        /// <summary>
        /// Hides every sprinkler control, panels included, but leaves nextbutton as it is, so
        /// SprinklerButton_Click can later restore the page the user left.
        /// </summary>
        private void StandpipeButton_Click(object sender, EventArgs e)
        {
            this.SprinklerButton.BackColor = Color.Silver;
            this.StandpipeButton.BackColor = Color.GhostWhite;
            this.resindentialPanel.Visible = false;
            this.lightHazardPanel.Visible = false;
            this.ordinaryHazard1Panel.Visible = false;
            this.ordinaryHazard2Panel.Visible = false;
            this.extraHazard1Panel.Visible = false;
            this.extraHazard2Panel.Visible = false;
            this.SprinklerDesignCriteriaGroupBox.Visible = false;
            this.codesAndStandards1GroupBox.Visible = false;
            this.standpipePanel.Visible = true;

        }

        private void colorpickerButton_Click(object sender, System.EventArgs e)
        {
            // The dialog's result is not checked, so the panel takes whatever colour colorDialog1
            // holds after it closes, including after a cancel.
            this.colorDialog1.ShowDialog();
            fontcolorPanel.BackColor = colorDialog1.Color;
        }

        //Reset Values
        private void resetValues_Click(object sender, EventArgs e)
        {
            // Resetting is handed entirely to updateJSONreset, the same call newFileButton_Click
            // makes after a path is chosen.
            updateJSONreset();
        }

        /// <summary>
        /// Rebuilds the follow-up combos of one system piping row whenever that row's root combo
        /// changes.
        /// </summary>
        private void rootCombo_SelectedIndexChangedSystemPiping(object sender, EventArgs e)
        {
            ComboBox combo = sender as ComboBox;
            // The row index is every digit of the sender's name joined in order: "rootCombo3"
            // gives 3, but a name with digits in two places, such as "c1row2", gives 12. A name
            // without any digit makes Convert.ToInt32 throw a FormatException.
            int base_selected_row_index = Convert.ToInt32(new string((sender as ComboBox).Name.Where(c => char.IsDigit(c)).ToArray()));
            // The row is cleared first so combos built for the previous choice do not remain
            // beside the new ones.
            clearComboRowSystemPiping(base_selected_row_index);

            // Choice 0 is the only one that uses the No1 size and type builders and the only one
            // that adds schedule and tech combos.
            if (combo.SelectedIndex == 0)
            {
                creatStartSizeNo1ComboSystemPiping(base_selected_row_index);
                creatEndSizeNo1ComboSystemPiping(base_selected_row_index);
                creatTypeNo1ComboSystemPiping(base_selected_row_index);
                creatSchComboSystemPiping(base_selected_row_index);
                creatTechComboSystemPiping(base_selected_row_index);
            }
            // Choices 1 and 3 get start size, end size and type combos from the No2 builders.
            if (combo.SelectedIndex == 1)
            {
                creatStartSizeNo2ComboSystemPiping(base_selected_row_index);
                creatEndSizeNo2ComboSystemPiping(base_selected_row_index);
                creatTypeNo2ComboSystemPiping(base_selected_row_index);
            }
            // Choices 2 and 4 get start and end size combos only. Any other index, such as -1 when
            // nothing is selected, leaves the row cleared.
            if (combo.SelectedIndex == 2)
            {
                creatStartSizeNo2ComboSystemPiping(base_selected_row_index);
                creatEndSizeNo2ComboSystemPiping(base_selected_row_index);
            }
            if (combo.SelectedIndex == 3)
            {
                creatStartSizeNo2ComboSystemPiping(base_selected_row_index);
                creatEndSizeNo2ComboSystemPiping(base_selected_row_index);
                creatTypeNo2ComboSystemPiping(base_selected_row_index);
            }
            if (combo.SelectedIndex == 4)
            {
                creatStartSizeNo2ComboSystemPiping(base_selected_row_index);
                creatEndSizeNo2ComboSystemPiping(base_selected_row_index);
            }
        }
        /// <summary>
        /// Handles a root combo change in the system fitting table, finding the row from the digits
        /// of the combo's name as the piping handler does.
        /// </summary>
        private void rootCombo_SelectedIndexChangedSystemFitting(object sender, EventArgs e)
        {
            ComboBox combo = sender as ComboBox;
            int base_selected_row_index = Convert.ToInt32(new string((combo.Name).Where(c => char.IsDigit(c)).ToArray()));
            // Collects every control whose cell lies in the selected row; FirstOrDefault then
            // picks the one in column 3, or null when that cell is empty. Other cells of the row
            // are kept.
            var controlsToRemove = systemFittingTable.Controls.Cast<Control>().Where(ctrl => systemFittingTable.GetCellPosition(ctrl).Row == base_selected_row_index).ToList();
            // The row's type combo of the earlier choice gives way to the new one.
            systemFittingTable.Controls.Remove(controlsToRemove.FirstOrDefault(ctrl => systemFittingTable.GetColumn(ctrl) == 3));

            // Choices 0 to 4 each have their own type builder, and choice 5 reuses the No2
            // builder. Any other index adds nothing after the removal.
            if (combo.SelectedIndex == 0) // change in base_combo to option one
            {
                creatTypeNo1ComboSystemFitting(base_selected_row_index);
            }
            if (combo.SelectedIndex == 1)
            {
                creatTypeNo2ComboSystemFitting(base_selected_row_index);
            }
            if (combo.SelectedIndex == 2)
            {
                creatTypeNo3ComboSystemFitting(base_selected_row_index);
            }
            if (combo.SelectedIndex == 3)
            {
                creatTypeNo4ComboSystemFitting(base_selected_row_index);
            }
            if (combo.SelectedIndex == 4)
            {
                creatTypeNo5ComboSystemFitting(base_selected_row_index);
            }
            if (combo.SelectedIndex == 5)
            {
                creatTypeNo2ComboSystemFitting(base_selected_row_index);
            }
        }

        /// <summary>
        /// Same flow as the system piping handler, applied to the standpipe piping table through
        /// its own clear and build methods.
        /// </summary>
        private void rootCombo_SelectedIndexChangedStandpipePiping(object sender, EventArgs e)
        {
            ComboBox combo = sender as ComboBox;
            int base_selected_row_index = Convert.ToInt32(new string((sender as ComboBox).Name.Where(c => char.IsDigit(c)).ToArray()));
            clearComboRowStandpipePiping(base_selected_row_index);

            if (combo.SelectedIndex == 0)
            {
                creatStartSizeNo1ComboStandpipePiping(base_selected_row_index);
                creatEndSizeNo1ComboStandpipePiping(base_selected_row_index);
                creatTypeNo1ComboStandpipePiping(base_selected_row_index);
                creatSchComboStandpipePiping(base_selected_row_index);
                creatTechComboStandpipePiping(base_selected_row_index);
            }
            if (combo.SelectedIndex == 1)
            {
                creatStartSizeNo2ComboStandpipePiping(base_selected_row_index);
                creatEndSizeNo2ComboStandpipePiping(base_selected_row_index);
                creatTypeNo2ComboStandpipePiping(base_selected_row_index);
            }
            if (combo.SelectedIndex == 2)
            {
                creatStartSizeNo2ComboStandpipePiping(base_selected_row_index);
                creatEndSizeNo2ComboStandpipePiping(base_selected_row_index);
            }
            if (combo.SelectedIndex == 3)
            {
                creatStartSizeNo2ComboStandpipePiping(base_selected_row_index);
                creatEndSizeNo2ComboStandpipePiping(base_selected_row_index);
                creatTypeNo2ComboStandpipePiping(base_selected_row_index);
            }
            if (combo.SelectedIndex == 4)
            {
                creatStartSizeNo2ComboStandpipePiping(base_selected_row_index);
                creatEndSizeNo2ComboStandpipePiping(base_selected_row_index);
            }
        }
        /// <summary>
        /// Same flow as the system fitting handler, working on standpipeFittingTable and its own
        /// type builders.
        /// </summary>
        private void rootCombo_SelectedIndexChangedStandpipeFitting(object sender, EventArgs e)
        {
            ComboBox combo = sender as ComboBox;
            int base_selected_row_index = Convert.ToInt32(new string((combo.Name).Where(c => char.IsDigit(c)).ToArray()));
            var controlsToRemove = standpipeFittingTable.Controls.Cast<Control>().Where(ctrl => standpipeFittingTable.GetCellPosition(ctrl).Row == base_selected_row_index).ToList();
            // The row's type combo of the earlier choice gives way to the new one.
            standpipeFittingTable.Controls.Remove(controlsToRemove.FirstOrDefault(ctrl => standpipeFittingTable.GetColumn(ctrl) == 3));

            if (combo.SelectedIndex == 0) // change in base_combo to option one
            {
                creatTypeNo1ComboStandpipeFitting(base_selected_row_index);
            }

            if (combo.SelectedIndex == 1)
            {
                creatTypeNo2ComboStandpipeFitting(base_selected_row_index);
            }
            if (combo.SelectedIndex == 2)
            {
                creatTypeNo3ComboStandpipeFitting(base_selected_row_index);
            }
            if (combo.SelectedIndex == 3)
            {
                creatTypeNo4ComboStandpipeFitting(base_selected_row_index);
            }
            if (combo.SelectedIndex == 4)
            {
                creatTypeNo5ComboStandpipeFitting(base_selected_row_index);
            }
            if (combo.SelectedIndex == 5)
            {
                creatTypeNo2ComboStandpipeFitting(base_selected_row_index);
            }
        }




        /// <summary>
        /// Keeps systemPipingTable at one row more than the counter's value, so RowCount - 1 is
        /// compared with Value throughout.
        /// </summary>
        private void systemPipingTableNumeric_ValueChanged(object sender, EventArgs e)
        {

            // RowCount is read once, so the loop bound stays fixed while rows are being added. For
            // example, RowCount 4 and Value 6 give 6 - 3 = 3 calls to addRowSystemPiping.
            int currentRowCount = systemPipingTable.RowCount;

            for (int i = 0; i < systemPipingTableNumeric.Value - (currentRowCount-1); i++)
            {
                addRowSystemPiping();
            }
            // When the counter went down, rows are removed until RowCount - 1 no longer exceeds
            // Value; RowCount 6 with Value 2 takes three calls to reach 3. The loop ends only if
            // removeRowSystemPiping lowers RowCount, and when Value already equals RowCount - 1
            // neither loop runs.
            while ((systemPipingTable.RowCount -1) > systemPipingTableNumeric.Value)
            {
                removeRowSystemPiping();
            }
        }
        /// <summary>
        /// Same add-then-remove sizing, for systemFittingTable.
        /// </summary>
        private void systemFittingTableNumeric_ValueChanged(object sender, EventArgs e)
        {

            int currentRowCount = systemFittingTable.RowCount;

            for (int i = 0; i < systemFittingTableNumeric.Value - (currentRowCount - 1); i++)
            {
                addRowSystemFitting();
            }
            while ((systemFittingTable.RowCount - 1) > systemFittingTableNumeric.Value)
            {
                removeRowSystemFitting();
            }
        }

        /// <summary>
        /// Same add-then-remove sizing, for standpipePipingTable.
        /// </summary>
        private void standpipePipingTableNumeric_ValueChanged(object sender, EventArgs e)
        {

            int currentRowCount = standpipePipingTable.RowCount;

            for (int i = 0; i < standpipePipingTableNumeric.Value - (currentRowCount - 1); i++)
            {
                addRowStandpipePiping();
            }
            while ((standpipePipingTable.RowCount - 1) > standpipePipingTableNumeric.Value)
            {
                removeRowStandpipePiping();
            }
        }
        /// <summary>
        /// Same add-then-remove sizing, for standpipeFittingTable.
        /// </summary>
        private void standpipeFittingTableNumeric_ValueChanged(object sender, EventArgs e)
        {

            int currentRowCount = standpipeFittingTable.RowCount;

            for (int i = 0; i < standpipeFittingTableNumeric.Value - (currentRowCount - 1); i++)
            {
                addRowStandpipeFitting();
            }
            while ((standpipeFittingTable.RowCount - 1) > standpipeFittingTableNumeric.Value)
            {
                removeRowStandpipeFitting();
            }
        }




        /// <summary>
        /// Same GhostWhite/Silver toggle as the other paired buttons, here between the sprinkler
        /// and standpipe material panels.
        /// </summary>
        private void sprinklerMaterialButton_Click(object sender, EventArgs e)
        {
            this.standpipeMaterialButton.BackColor = Color.Silver;
            this.sprinklerMaterialButton.BackColor = Color.GhostWhite;
            this.sprinklerMaterialPanel.Visible = true;
            this.standpipeMaterialPanel.Visible = false;
        }
        private void standpipeMaterialButton_Click(object sender, EventArgs e)
        {
            this.sprinklerMaterialButton.BackColor = Color.Silver;
            this.standpipeMaterialButton.BackColor = Color.GhostWhite;
            this.standpipeMaterialPanel.Visible = true;
            this.sprinklerMaterialPanel.Visible = false;
        }

        /// <summary>
        /// Picks a new JSON path, stores it in fileToSave and calls updateJSONreset, so the new
        /// file starts from reset values.
        /// </summary>
        private void newFileButton_Click(object sender, EventArgs e)
        {
            string parentFolderPath = _filePath;

            // check if the folder exists, if not, create it
            if (!Directory.Exists(parentFolderPath))
            {
                // The folder is created if absent so the dialog can open in it as its starting
                // directory.
                Directory.CreateDirectory(parentFolderPath);
            }


            SaveFileDialog saveFileDialog = new SaveFileDialog();
            saveFileDialog.InitialDirectory = _filePath;
            saveFileDialog.Filter = "json (*.json)|*.json";
            saveFileDialog.Title = "Save File";
            // The dialog's result is ignored, and the choice is judged by FileName instead. A
            // fresh dialog leaves FileName empty when cancelled, so cancelling shows the error
            // box.
            saveFileDialog.ShowDialog();


            if (saveFileDialog.FileName != "")
            {
                fileToSave = saveFileDialog.FileName;
                updateJSONreset();
            }
            else
            {
                MessageBox.Show("Try again!", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
        /// <summary>
        /// Opens an existing file: its path is stored in fileToSave before AccessJsonValues is
        /// called.
        /// </summary>
        private void openFileButton_Click(object sender, EventArgs e)
        {
            string parentFolderPath = _filePath;

            // check if the folder exists, if not, create it
            if (!Directory.Exists(parentFolderPath))
            {
                Directory.CreateDirectory(parentFolderPath);
            }

            OpenFileDialog openFileDialog1 = new OpenFileDialog();
            openFileDialog1.InitialDirectory = _filePath;

            // Only .json files are listed, under the label "All Files".
            openFileDialog1.Filter = "All Files|*.json";
            openFileDialog1.Title = "Select a file";
            // Here the DialogResult is checked, so cancelling or closing the dialog shows the
            // error message and leaves fileToSave unchanged.
            if (openFileDialog1.ShowDialog() == DialogResult.OK)
            {
                fileToSave = openFileDialog1.FileName;
                AccessJsonValues();
            }
            else
            {
                MessageBox.Show("Try again!", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Only changes fileToSave. This handler writes nothing and calls no reset or load method.
        /// </summary>
        private void saveAsButton_Click(object sender, EventArgs e)
        {
            string parentFolderPath = _filePath;

            // check if the folder exists, if not, create it
            if (!Directory.Exists(parentFolderPath))
            {
                Directory.CreateDirectory(parentFolderPath);
            }


            SaveFileDialog saveFileDialog = new SaveFileDialog();
            saveFileDialog.InitialDirectory = _filePath;
            saveFileDialog.Filter = "json (*.json)|*.json";
            saveFileDialog.Title = "Save File";
            // As in newFileButton_Click, the result is ignored and an empty FileName after a
            // cancel leads to the error message.
            saveFileDialog.ShowDialog();


            if (saveFileDialog.FileName != "")
            {
                fileToSave = saveFileDialog.FileName;
            }
            else
            {
                MessageBox.Show("Try again!", "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void FormProj_KeyDown(object sender, KeyEventArgs e)
        {
            // Pressing Escape closes the whole form.
            if (e.KeyCode == Keys.Escape)
            {
                Close();
            }
        }

        /// <summary>
        /// CheckedChanged fires on unchecking as well, and this handler does not read Checked, so
        /// it applies the metric unit labels and preset font heights on every state change of
        /// metricRadio.
        /// </summary>
        private void metricRadio_CheckedChanged(object sender, EventArgs e)
        {
            this.buildingAreaUnitLabel.Text = "SQ.M";
            this.buildingHeightLabel.Text = "M";
            this.fontheight1TextBox.Text = "1250";
            this.fontheight2TextBox.Text = "1000";
            this.fontheight3TextBox.Text = "750";
            this.fontheight4TextBox.Text = "500";
        }

        /// <summary>
        /// Same as metricRadio_CheckedChanged, but sets the imperial unit labels and a different
        /// set of preset font heights on every state change of imperialRadio.
        /// </summary>
        private void imperialRadio_CheckedChanged(object sender, EventArgs e)
        {
            this.buildingAreaUnitLabel.Text = "SQ.FT";
            this.buildingHeightLabel.Text = "FT";
            this.fontheight1TextBox.Text = "50";
            this.fontheight2TextBox.Text = "40";
            this.fontheight3TextBox.Text = "30";
            this.fontheight4TextBox.Text = "20";
        }

        /// <summary>
        /// Empty handler; clicks on the page run no code here.
        /// </summary>
        private void projectTabPage_Click(object sender, EventArgs e)
        {

        }

        private void ordinaryHazard2Panel_Paint(object sender, PaintEventArgs e)
        {

        }

        private void hintBox_Enter(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// The designer's components container is disposed only when disposing is true, that is, on
        /// an explicit Dispose call. base.Dispose runs in every case so the Form releases its own
        /// resources.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
        #endregion
    }
}
