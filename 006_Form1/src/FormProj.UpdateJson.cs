/*
 * Turns the current state of the FormProj dialog into one JSON object and writes it to the path
 * held in fileToSave. updateJSON first copies control values into a JSONcreator. It then walks
 * four row tables (system piping, system fitting, standpipe piping and standpipe fitting), reading
 * parallel combo-box lists for rows 1 up to each table's numeric count. Next it concatenates the
 * JSON text: scalar values come straight from the controls, text passes through JsonText, and the
 * twenty row arrays come from the JSONcreator. The finished string goes to File.WriteAllText in a
 * single call, so nothing is written until every control has been read.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using System;
using System.IO;
using System.Linq;
using System.Drawing;
using System.Windows.Forms;

namespace Form1
{
    public partial class FormProj : Form
    {        
        /// <summary>
        /// Saves the dialog's entries to the file at fileToSave so they can be restored later. The
        /// row arrays are filled first because the JSON string below reads them from the object.
        /// Any exception from a row loop or from the write leaves the file as it was before the
        /// call.
        /// </summary>
        private void updateJSON()
        {
            // This object gathers the current control values. Below, only its row arrays feed the
            // JSON. Every scalar key in the file is read again from the controls themselves, so a
            // key added here alone never reaches the file. Each new field has to be added to the
            // string as well.
            var changes = new JSONcreator
            {
                wetCheckBox = wetCheckBox.Checked,
                dryCheckBox = dryCheckBox.Checked,
                preactionCheckBox = preactionCheckBox.Checked,
                delugeCheckBox = delugeCheckBox.Checked,
                newBuildingRadio = newBuildingRadio.Checked,
                existingBuildingRadio = existingBuildingRadio.Checked,
                DesigningRadio = DesigningCheckBox.Checked,
                installingRadio = installingCheckBox.Checked,
                singleRadio = singleRadio.Checked,
                doubleRadio = doubleRadio.Checked,
                nonRadio = nonRadio.Checked,

                scopeAreaTextBox = scopeAreaTextBox.Text,
                scopeFlangeTextBox = scopeFlangeTextBox.Text,
                descriptionTextBox = descriptionTextBox.Text,
                storeyTextBox = storeyTextBox.Text,
                heightTextBox = heightTextBox.Text,
                constructionTextBox = constructionTextBox.Text,
                OccupancyTextBox = OccupancyTextBox.Text,
                NFPA13ComboBox = NFPA13ComboBox.SelectedIndex,
                NFPA13DComboBox = NFPA13DComboBox.SelectedIndex,
                NFPA13RComboBox = NFPA13RComboBox.SelectedIndex,

                intBuildingCodeComboBox = intBuildingCodeComboBox.SelectedIndex,
                locBuildingCodeTextBox = locBuildingCodeTextBox.Text,
                activeSolutionTextBox = activeSolutionTextBox.Text,

                extraHazard2AreaIncludeno1TextBox = extraHazard2AreaIncludeno1TextBox.Text,
                extraHazard2AreaIncludeno2TextBox = extraHazard2AreaIncludeno2TextBox.Text,
                extraHazard2AreaIncludeno3TextBox = extraHazard2AreaIncludeno3TextBox.Text,

                extraHazard2no11Radio = extraHazard2no11Radio.Checked,
                extraHazard2no12Radio = extraHazard2no12Radio.Checked,
                extraHazard2no21Radio = extraHazard2no21Radio.Checked,
                extraHazard2no22Radio = extraHazard2no22Radio.Checked,
                extraHazard2no31Radio = extraHazard2no31Radio.Checked,
                extraHazard2no32Radio = extraHazard2no32Radio.Checked,

                extraHazard2no1percentTextBox = extraHazard2no1percentTextBox.Text,
                extraHazard2no2percentTextBox = extraHazard2no2percentTextBox.Text,
                extraHazard2no3percentTextBox = extraHazard2no3percentTextBox.Text,
                extraHazard2no1appiedComboBox = extraHazard2no1appiedComboBox.SelectedIndex,
                extraHazard2no2appiedComboBox = extraHazard2no2appiedComboBox.SelectedIndex,
                extraHazard2no3appiedComboBox = extraHazard2no3appiedComboBox.SelectedIndex,
                extraHazard2no1resultTextBox = extraHazard2no1resultTextBox.Text,
                extraHazard2no2resultTextBox = extraHazard2no2resultTextBox.Text,
                extraHazard2no3resultTextBox = extraHazard2no3resultTextBox.Text,

                extraHazard2no1reachTextBox = extraHazard2no1reachTextBox.Text,
                extraHazard2no2reachTextBox = extraHazard2no2reachTextBox.Text,
                extraHazard2no3reachTextBox = extraHazard2no3reachTextBox.Text,

                extraHazard1AreaIncludeno1TextBox = extraHazard1AreaIncludeno1TextBox.Text,
                extraHazard1AreaIncludeno2TextBox = extraHazard1AreaIncludeno2TextBox.Text,
                extraHazard1AreaIncludeno3TextBox = extraHazard1AreaIncludeno3TextBox.Text,

                extraHazard1no11Radio = extraHazard1no11Radio.Checked,
                extraHazard1no12Radio = extraHazard1no12Radio.Checked,
                extraHazard1no21Radio = extraHazard1no21Radio.Checked,
                extraHazard1no22Radio = extraHazard1no22Radio.Checked,
                extraHazard1no31Radio = extraHazard1no31Radio.Checked,
                extraHazard1no32Radio = extraHazard1no32Radio.Checked,

                extraHazard1no1percentTextBox = extraHazard1no1percentTextBox.Text,
                extraHazard1no2percentTextBox = extraHazard1no2percentTextBox.Text,
                extraHazard1no3percentTextBox = extraHazard1no3percentTextBox.Text,
                extraHazard1no1appiedComboBox = extraHazard1no1appiedComboBox.SelectedIndex,
                extraHazard1no2appiedComboBox = extraHazard1no2appiedComboBox.SelectedIndex,
                extraHazard1no3appiedComboBox = extraHazard1no3appiedComboBox.SelectedIndex,
                extraHazard1no1resultTextBox = extraHazard1no1resultTextBox.Text,
                extraHazard1no2resultTextBox = extraHazard1no2resultTextBox.Text,
                extraHazard1no3resultTextBox = extraHazard1no3resultTextBox.Text,

                extraHazard1no1reachTextBox = extraHazard1no1reachTextBox.Text,
                extraHazard1no2reachTextBox = extraHazard1no2reachTextBox.Text,
                extraHazard1no3reachTextBox = extraHazard1no3reachTextBox.Text,

                ordinaryHazard1AreaIncludeno1TextBox = ordinaryHazard1AreaIncludeno1TextBox.Text,
                ordinaryHazard1AreaIncludeno2TextBox = ordinaryHazard1AreaIncludeno2TextBox.Text,
                ordinaryHazard1AreaIncludeno3TextBox = ordinaryHazard1AreaIncludeno3TextBox.Text,

                ordinaryHazard1no11Radio = ordinaryHazard1no11Radio.Checked,
                ordinaryHazard1no12Radio = ordinaryHazard1no12Radio.Checked,
                ordinaryHazard1no21Radio = ordinaryHazard1no21Radio.Checked,
                ordinaryHazard1no22Radio = ordinaryHazard1no22Radio.Checked,
                ordinaryHazard1no31Radio = ordinaryHazard1no31Radio.Checked,
                ordinaryHazard1no32Radio = ordinaryHazard1no32Radio.Checked,

                ordinaryHazard1no1percentTextBox = ordinaryHazard1no1percentTextBox.Text,
                ordinaryHazard1no2percentTextBox = ordinaryHazard1no2percentTextBox.Text,
                ordinaryHazard1no3percentTextBox = ordinaryHazard1no3percentTextBox.Text,
                ordinaryHazard1no1appiedComboBox = ordinaryHazard1no1appiedComboBox.SelectedIndex,
                ordinaryHazard1no2appiedComboBox = ordinaryHazard1no2appiedComboBox.SelectedIndex,
                ordinaryHazard1no3appiedComboBox = ordinaryHazard1no3appiedComboBox.SelectedIndex,
                ordinaryHazard1no1resultTextBox = ordinaryHazard1no1resultTextBox.Text,
                ordinaryHazard1no2resultTextBox = ordinaryHazard1no2resultTextBox.Text,
                ordinaryHazard1no3resultTextBox = ordinaryHazard1no3resultTextBox.Text,

                ordinaryHazard1no1reachTextBox = ordinaryHazard1no1reachTextBox.Text,
                ordinaryHazard1no2reachTextBox = ordinaryHazard1no2reachTextBox.Text,
                ordinaryHazard1no3reachTextBox = ordinaryHazard1no3reachTextBox.Text,

                ordinaryHazard2AreaIncludeno1TextBox = ordinaryHazard2AreaIncludeno1TextBox.Text,
                ordinaryHazard2AreaIncludeno2TextBox = ordinaryHazard2AreaIncludeno2TextBox.Text,
                ordinaryHazard2AreaIncludeno3TextBox = ordinaryHazard2AreaIncludeno3TextBox.Text,

                ordinaryHazard2no11Radio = ordinaryHazard2no11Radio.Checked,
                ordinaryHazard2no12Radio = ordinaryHazard2no12Radio.Checked,
                ordinaryHazard2no21Radio = ordinaryHazard2no21Radio.Checked,
                ordinaryHazard2no22Radio = ordinaryHazard2no22Radio.Checked,
                ordinaryHazard2no31Radio = ordinaryHazard2no31Radio.Checked,
                ordinaryHazard2no32Radio = ordinaryHazard2no32Radio.Checked,

                ordinaryHazard2no1percentTextBox = ordinaryHazard2no1percentTextBox.Text,
                ordinaryHazard2no2percentTextBox = ordinaryHazard2no2percentTextBox.Text,
                ordinaryHazard2no3percentTextBox = ordinaryHazard2no3percentTextBox.Text,
                ordinaryHazard2no1appiedComboBox = ordinaryHazard2no1appiedComboBox.SelectedIndex,
                ordinaryHazard2no2appiedComboBox = ordinaryHazard2no2appiedComboBox.SelectedIndex,
                ordinaryHazard2no3appiedComboBox = ordinaryHazard2no3appiedComboBox.SelectedIndex,
                ordinaryHazard2no1resultTextBox = ordinaryHazard2no1resultTextBox.Text,
                ordinaryHazard2no2resultTextBox = ordinaryHazard2no2resultTextBox.Text,
                ordinaryHazard2no3resultTextBox = ordinaryHazard2no3resultTextBox.Text,

                ordinaryHazard2no1reachTextBox = ordinaryHazard2no1reachTextBox.Text,
                ordinaryHazard2no2reachTextBox = ordinaryHazard2no2reachTextBox.Text,
                ordinaryHazard2no3reachTextBox = ordinaryHazard2no3reachTextBox.Text,

                lightHazardAreaIncludeno1TextBox = lightHazardAreaIncludeno1TextBox.Text,
                lightHazardAreaIncludeno2TextBox = lightHazardAreaIncludeno2TextBox.Text,
                lightHazardAreaIncludeno3TextBox = lightHazardAreaIncludeno3TextBox.Text,

                lightHazardno11Radio = lightHazardno11Radio.Checked,
                lightHazardno12Radio = lightHazardno12Radio.Checked,
                lightHazardno21Radio = lightHazardno21Radio.Checked,
                lightHazardno22Radio = lightHazardno22Radio.Checked,
                lightHazardno31Radio = lightHazardno31Radio.Checked,
                lightHazardno32Radio = lightHazardno32Radio.Checked,

                lightHazardno1percentTextBox = lightHazardno1percentTextBox.Text,
                lightHazardno2percentTextBox = lightHazardno2percentTextBox.Text,
                lightHazardno3percentTextBox = lightHazardno3percentTextBox.Text,
                lightHazardno1appiedComboBox = lightHazardno1appiedComboBox.SelectedIndex,
                lightHazardno2appiedComboBox = lightHazardno2appiedComboBox.SelectedIndex,
                lightHazardno3appiedComboBox = lightHazardno3appiedComboBox.SelectedIndex,
                lightHazardno1resultTextBox = lightHazardno1resultTextBox.Text,
                lightHazardno2resultTextBox = lightHazardno2resultTextBox.Text,
                lightHazardno3resultTextBox = lightHazardno3resultTextBox.Text,

                lightHazardno1reachTextBox = lightHazardno1reachTextBox.Text,
                lightHazardno2reachTextBox = lightHazardno2reachTextBox.Text,
                lightHazardno3reachTextBox = lightHazardno3reachTextBox.Text,

                residentialAreaIncludeno1TextBox = residentialAreaIncludeno1TextBox.Text,
                residentialAreaIncludeno2TextBox = residentialAreaIncludeno2TextBox.Text,
                residentialAreaIncludeno3TextBox = residentialAreaIncludeno3TextBox.Text,

                residentialno1reachTextBox = residentialno1reachTextBox.Text,
                residentialno2reachTextBox = residentialno2reachTextBox.Text,
                residentialno3reachTextBox = residentialno3reachTextBox.Text,

                standpipeNFPA13ComboBox = standpipeNFPA13ComboBox.SelectedIndex,
                standpipeintBuildingCodeComboBox = standpipeintBuildingCodeComboBox.SelectedIndex,
                standpipelocBuildingCodeTextBox = standpipelocBuildingCodeTextBox.Text,
                standpipeactiveSolutionTextBox = standpipeactiveSolutionTextBox.Text,
                standpipeBuildingHeightTextBox = standpipeBuildingHeightTextBox.Text,
                standpipeTotslBuildingAreaTextBox = standpipeTotslBuildingAreaTextBox.Text,
                standpipeClassno1ComboBox = standpipeClassno1ComboBox.SelectedIndex,
                standpipeTypeno1ComboBox = standpipeTypeno1ComboBox.SelectedIndex,

                staticTextBox = staticTextBox.Text,
                residual11TextBox = residual11TextBox.Text,
                residual12TextBox = residual12TextBox.Text,
                residual21TextBox = residual21TextBox.Text,
                residual22TextBox = residual22TextBox.Text,

                dateDayTextBox = dateDayTextBox.Text,
                dateMonthTextBox = dateMonthTextBox.Text,
                dateYearTextBox = dateYearTextBox.Text,
                streetLocationTextBox = streetLocationTextBox.Text,
                cityLocationTextBox = cityLocationTextBox.Text,
                stateLocationTextBox = stateLocationTextBox.Text,

                electricalCheckBox = electricalCheckBox.Checked,
                dieselCheckBox = dieselCheckBox.Checked,
                jockeyCheckBox = jockeyCheckBox.Checked,

                mainpump1TextBox = mainpump1TextBox.Text,
                mainpump2TextBox = mainpump2TextBox.Text,
                jockeypump1TextBox = jockeypump1TextBox.Text,
                jockeypump2TextBox = jockeypump2TextBox.Text,

                notes1TextBox = notes1TextBox.Text,

                extra1CheckBox = extra1CheckBox.Checked,
                extra2CheckBox = extra2CheckBox.Checked,
                extra8CheckBox = extra8CheckBox.Checked,
                extra3CheckBox = extra3CheckBox.Checked,
                extra4CheckBox = extra4CheckBox.Checked,
                extra5CheckBox = extra5CheckBox.Checked,
                extra6CheckBox = extra6CheckBox.Checked,
                extra7CheckBox = extra7CheckBox.Checked,
                extaNotesTextBox = extaNotesTextBox.Text,

                fontstyleComboBox = fontstyleComboBox.SelectedIndex,
                fontheight1ComboBox = fontheight1TextBox.Text,
                fontheight2ComboBox = fontheight2TextBox.Text,
                fontheight3ComboBox = fontheight3TextBox.Text,
                fontheight4ComboBox = fontheight4TextBox.Text,
                numericUpDown1 = numericUpDown1.Value,
                numericUpDown2 = numericUpDown2.Value,
                numericUpDown3 = numericUpDown3.Value,
                numericUpDown4 = numericUpDown4.Value,
                numericUpDown5 = numericUpDown5.Value,
                numericUpDown6 = numericUpDown6.Value,
                numericUpDown7 = numericUpDown7.Value,
                colorDialog1 = colorDialog1.Color,

                systemPipingTableNumeric = systemPipingTableNumeric.Value,
                systemFittingTableNumeric = systemFittingTableNumeric.Value,
                standpipePipingTableNumeric = standpipePipingTableNumeric.Value,
                standpipeFittingTableNumeric = standpipeFittingTableNumeric.Value,

                materialComboxSystemPipingSelected = new int[10],
                typeCombosSystemPipingSelected = new int[10],
                startSizeCombosSystemPipingSelected = new int[10],
                endSizeCombosSystemPipingSelected = new int[10],
                schCombosSystemPipingSelected = new int[10],
                techCombosSystemPipingSelected = new int[10],

                materialComboxSystemFittingSelected = new int[10],
                typeCombosSystemFittingSelected = new int[10],
                startSizeCombosSystemFittingSelected = new int[10],
                endSizeCombosSystemFittingSelected = new int[10],

                materialComboxStandpipePipingSelected = new int[10],
                typeCombosStandpipePipingSelected = new int[10],
                startSizeCombosStandpipePipingSelected = new int[10],
                endSizeCombosStandpipePipingSelected = new int[10],
                schCombosStandpipePipingSelected = new int[10],
                techCombosStandpipePipingSelected = new int[10],

                materialComboxStandpipeFittingSelected = new int[10],
                typeCombosStandpipeFittingSelected = new int[10],
                startSizeCombosStandpipeFittingSelected = new int[10],
                endSizeCombosStandpipeFittingSelected = new int[10]
            };

            // Fill dynamic arrays
            for (int i = 1; i <= systemPipingTableNumeric.Value; i++)
            {
                // Rows are 1-based, so slot 0 of every array is never written and always saves as
                // 0. Each array has 10 slots, so the count from the numeric control must stay at 9
                // or less. At 10 or more the loop indexes past the end and throws
                // IndexOutOfRangeException before anything is written to disk. The combo lists are
                // indexed the same way and need an entry at each index up to that count.
                changes.materialComboxSystemPipingSelected[i] = Convert.ToInt32(materialComboxSystemPiping[i].SelectedIndex);
                // Material indices 2 and 4, and no selection (-1), leave this row's type slot
                // untouched, so it keeps the 0 the array was created with. A saved 0 therefore
                // stands both for "first type chosen" and for "no type stored".
                if (materialComboxSystemPiping[i].SelectedIndex != 2 && materialComboxSystemPiping[i].SelectedIndex != 4 && materialComboxSystemPiping[i].SelectedIndex != -1)
                {
                    // Convert.ToInt32 on an int returns the same value. The stored value is the
                    // type's position in its list, not its text.
                    changes.typeCombosSystemPipingSelected[i] = Convert.ToInt32(typeCombosSystemPiping[i].SelectedIndex);
                }
                // Start and end sizes are stored for every row in use, whatever material is
                // chosen, including -1 when nothing is selected.
                changes.startSizeCombosSystemPipingSelected[i] = Convert.ToInt32(startSizeCombosSystemPiping[i].SelectedIndex);
                // End size follows the same rule as start size, so both columns carry a value for
                // every row from 1 to the count. For example, with systemPipingTableNumeric at 3
                // the loop runs for i = 1, 2 and 3, and the saved end-size array reads [0, e1, e2,
                // e3, 0, 0, 0, 0, 0, 0]. A row with the first size chosen also saves 0, the same
                // as a row past the count. Only the saved count therefore tells which slots hold
                // real rows; an empty combo inside the count saves -1.
                changes.endSizeCombosSystemPipingSelected[i] = Convert.ToInt32(endSizeCombosSystemPiping[i].SelectedIndex);
                // Schedule and the tech column are read only when material index 0 is chosen. For
                // any other material both slots stay 0 in the saved arrays.
                if (materialComboxSystemPiping[i].SelectedIndex == 0)
                {
                    // The schedule combo for row i is read only inside this branch, so rows with
                    // any other material never touch schCombosSystemPiping[i]. With material 0 and
                    // nothing chosen in the schedule combo, the slot saves -1. With material 0 and
                    // the first schedule chosen, it saves 0, the same value any other material
                    // leaves. For example, row 2 with material 0 and schedule index 3 saves 3 at
                    // slot 2. If its material is changed to 1, the next save writes 0 there,
                    // because every array is created fresh on each call.
                    changes.schCombosSystemPipingSelected[i] = Convert.ToInt32(schCombosSystemPiping[i].SelectedIndex);
                    // Tech is read in the same branch as schedule, so for a given row the two
                    // slots are either both taken from their combos or both left at 0. As a worked
                    // row, material 0, type 1, start 2, end 5, schedule 3 and tech 1 put 0, 1, 2,
                    // 5, 3 and 1 into slot i of the six system piping arrays, in the order
                    // material, type, start, end, sch, tech. With material 0 and no tech chosen,
                    // this slot holds -1, a value it can take only under material 0.
                    changes.techCombosSystemPipingSelected[i] = Convert.ToInt32(techCombosSystemPiping[i].SelectedIndex);
                }
            }

            // Same 1-based, 10-slot layout as the piping arrays: the fitting count must not exceed
            // 9.
            for (int i = 1; i <= systemFittingTableNumeric.Value; i++)
            {
                // Fitting rows fill only four arrays: there is no schedule or tech column, so each
                // fitting table contributes four keys to the JSON where a piping table contributes
                // six. The loop bound comes from systemFittingTableNumeric, separate from the
                // piping count, so the two tables can hold different numbers of rows, for example
                // four piping rows and one fitting row. The material index is stored for each row
                // in range, including -1 when the combo is empty.
                changes.materialComboxSystemFittingSelected[i] = Convert.ToInt32(materialComboxSystemFitting[i].SelectedIndex);
                // For fittings only material index 6 and no selection (-1) skip the type, unlike
                // the piping tables, which skip 2 and 4.
                if (materialComboxSystemFitting[i].SelectedIndex != 6 && materialComboxSystemFitting[i].SelectedIndex != -1)
                {
                    // Because the fitting rule excludes only 6, material indices 2 and 4 do store
                    // a type here, although they would not in a piping row. For example, a fitting
                    // row with material 4 and type 2 saves 2 in typeCombosSystemFittingSelected,
                    // while the same choices in a piping row would save 0. A row with material 6
                    // saves 0 whatever its type combo shows, so the file holds no type for that
                    // row.
                    changes.typeCombosSystemFittingSelected[i] = Convert.ToInt32(typeCombosSystemFitting[i].SelectedIndex);
                }
                // Start size is saved for every fitting row in range, with no condition, unlike
                // the type column above. The stored number is a position in the size combo's item
                // list, not the size text. The value therefore restores the same size only if that
                // list holds the same items in the same order when it is read back.
                changes.startSizeCombosSystemFittingSelected[i] = Convert.ToInt32(startSizeCombosSystemFitting[i].SelectedIndex);
                // End size is also stored with no condition. For example, with
                // systemFittingTableNumeric at 2, rows 1 and 2 are read and slots 0 and 3 to 9
                // stay 0. Each of the four fitting arrays is then joined into ten comma-separated
                // numbers, such as [0, 1, 3, 0, 0, 0, 0, 0, 0, 0]. A count of 0 skips the loop
                // entirely, so all four arrays save as ten zeros.
                changes.endSizeCombosSystemFittingSelected[i] = Convert.ToInt32(endSizeCombosSystemFitting[i].SelectedIndex);
            }

            // The standpipe piping table follows the same layout and rules as the system piping
            // table, with its own row count.
            for (int i = 1; i <= standpipePipingTableNumeric.Value; i++)
            {
                // This loop is driven by standpipePipingTableNumeric, so its row count is separate
                // from the system piping table. With a system count of 5 and a standpipe count of
                // 2, only rows 1 and 2 of the standpipe lists are read. The count is a decimal
                // from NumericUpDown.Value and i is compared to it as a decimal, so a value of 2.5
                // would read rows 1 and 2. Each standpipe list must have an entry at every index
                // up to the count.
                changes.materialComboxStandpipePipingSelected[i] = Convert.ToInt32(materialComboxStandpipePiping[i].SelectedIndex);
                // Same exclusion as the system piping table: with material index 2, 4 or -1 the
                // type stays at the array's default 0.
                if (materialComboxStandpipePiping[i].SelectedIndex != 2 && materialComboxStandpipePiping[i].SelectedIndex != 4 && materialComboxStandpipePiping[i].SelectedIndex != -1)
                {
                    // The type is saved as its position in the row's type list. For example,
                    // material 1 with type 3 saves 3, while material 2 or 4 with type 3 saves 0,
                    // as does an empty material combo. The type combo for the row is not read at
                    // all when the material test fails, so its value has no effect on the file in
                    // those cases.
                    changes.typeCombosStandpipePipingSelected[i] = Convert.ToInt32(typeCombosStandpipePiping[i].SelectedIndex);
                }
                // Standpipe start size is saved for every row from 1 to the standpipe count,
                // whatever the material. These values reach the JSON only through the string.Join
                // calls on the arrays held by changes. The scalar keys, by contrast, are read
                // again from the controls when the string is built.
                changes.startSizeCombosStandpipePipingSelected[i] = Convert.ToInt32(startSizeCombosStandpipePiping[i].SelectedIndex);
                // Standpipe end size follows the same unconditional rule. Slot 0 is always 0 and
                // unused slots stay 0, so with standpipePipingTableNumeric at 1 the end-size array
                // saves as [0, x, 0, 0, 0, 0, 0, 0, 0, 0]. Here x is the row's selected index, or
                // -1 if nothing was chosen.
                changes.endSizeCombosStandpipePipingSelected[i] = Convert.ToInt32(endSizeCombosStandpipePiping[i].SelectedIndex);
                // As in the system table, schedule and tech are stored only for material index 0
                // and are otherwise left at 0.
                if (materialComboxStandpipePiping[i].SelectedIndex == 0)
                {
                    // Standpipe schedule is read only for material 0. For any other material the
                    // slot keeps 0. That 0 cannot be told apart from a first-schedule choice made
                    // under material 0 unless the material array at the same slot is checked too.
                    changes.schCombosStandpipePipingSelected[i] = Convert.ToInt32(schCombosStandpipePiping[i].SelectedIndex);
                    // Tech is read in the same branch as schedule. A new column that depends on
                    // material needs two additions: an int[10] in the initializer and a key with
                    // string.Join in the JSON string. Filling an array here without adding its key
                    // means the values never reach the file, because the string lists each array
                    // by name.
                    changes.techCombosStandpipePipingSelected[i] = Convert.ToInt32(techCombosStandpipePiping[i].SelectedIndex);
                }
            }

            // The standpipe fittings follow the system fitting rules, with its own row count and
            // arrays.
            for (int i = 1; i <= standpipeFittingTableNumeric.Value; i++)
            {
                // Standpipe fitting material is read for rows 1 to standpipeFittingTableNumeric.
                // Like the system fitting table, this table has four arrays and no schedule or
                // tech column. When the count is 10 or more, this statement fails once i reaches
                // 10, before the JSON string is built, so nothing is written to disk.
                changes.materialComboxStandpipeFittingSelected[i] = Convert.ToInt32(materialComboxStandpipeFitting[i].SelectedIndex);
                // Same rule as the system fitting table: material index 6 or -1 leaves the type
                // slot at 0.
                if (materialComboxStandpipeFitting[i].SelectedIndex != 6 && materialComboxStandpipeFitting[i].SelectedIndex != -1)
                {
                    // Material 6 and an empty material combo leave this slot at 0, while indices 2
                    // and 4 store the type, unlike the standpipe piping rows. For example,
                    // material 2 with type 1 saves 1 here, but the same choices would save 0 in
                    // typeCombosStandpipePipingSelected.
                    changes.typeCombosStandpipeFittingSelected[i] = Convert.ToInt32(typeCombosStandpipeFitting[i].SelectedIndex);
                }
                // Start size of a standpipe fitting is saved for each row in range with no
                // condition. An empty combo saves -1, and rows past the count stay 0.
                changes.startSizeCombosStandpipeFittingSelected[i] = Convert.ToInt32(startSizeCombosStandpipeFitting[i].SelectedIndex);
                // This is the last row array filled, and all twenty arrays read by the JSON string
                // are complete once this loop ends. That is why the string is built only after all
                // four loops. Moving the string above any loop would write zeros for that table's
                // rows.
                changes.endSizeCombosStandpipeFittingSelected[i] = Convert.ToInt32(endSizeCombosStandpipeFitting[i].SelectedIndex);
            }

            // The JSON is built by hand. Booleans are lowercased because bool.ToString gives
            // "True" or "False", and JSON accepts only true or false. Text boxes go in between
            // quotes exactly as typed. Combo indices and numeric values go in bare, so an empty
            // combo writes -1. Key order follows this string, not the object above, and some keys
            // differ from the object's names, such as buildingCodeTextBox and the fontheight keys.
            // Whatever reads the file back must use the names written here.
            string json = "{ \"wetCheckBox\": " + wetCheckBox.Checked.ToString().ToLower() +
                ", \"dryCheckBox\": " + dryCheckBox.Checked.ToString().ToLower() +
                ", \"preactionCheckBox\": " + preactionCheckBox.Checked.ToString().ToLower() +
                ", \"delugeCheckBox\": " + delugeCheckBox.Checked.ToString().ToLower() +
                ", \"newBuildingRadio\": " + newBuildingRadio.Checked.ToString().ToLower() +
                ", \"existingBuildingRadio\": " + existingBuildingRadio.Checked.ToString().ToLower() +
                ", \"DesigningRadio\": " + DesigningCheckBox.Checked.ToString().ToLower() +
                ", \"installingRadio\": " + installingCheckBox.Checked.ToString().ToLower() +
                ", \"singleRadio\": " + singleRadio.Checked.ToString().ToLower() +
                ", \"doubleRadio\": " + doubleRadio.Checked.ToString().ToLower() +
                ", \"nonRadio\": " + nonRadio.Checked.ToString().ToLower() +

                ", \"scopeAreaTextBox\": \"" + JsonText(scopeAreaTextBox.Text) + "\"" +
                ", \"scopeFlangeTextBox\": \"" + JsonText(scopeFlangeTextBox.Text) + "\"" +
                ", \"descriptionTextBox\": \"" + JsonText(descriptionTextBox.Text) + "\"" +
                ", \"storeyTextBox\": \"" + JsonText(storeyTextBox.Text) + "\"" +
                ", \"heightTextBox\": \"" + JsonText(heightTextBox.Text) + "\"" +
                ", \"constructionTextBox\": \"" + JsonText(constructionTextBox.Text) + "\"" +
                ", \"OccupancyTextBox\": \"" + JsonText(OccupancyTextBox.Text) + "\"" +
                ", \"buildingCodeTextBox\": \"" + JsonText(standpipelocBuildingCodeTextBox.Text) + "\"" +
                ", \"NFPA13ComboBox\": " + NFPA13ComboBox.SelectedIndex.ToString() +
                ", \"NFPA13DComboBox\": " + NFPA13DComboBox.SelectedIndex.ToString() +
                ", \"NFPA13RComboBox\": " + NFPA13RComboBox.SelectedIndex.ToString() +

                ", \"intBuildingCodeComboBox\": " + intBuildingCodeComboBox.SelectedIndex.ToString() +
                ", \"locBuildingCodeTextBox\": \"" + JsonText(locBuildingCodeTextBox.Text) + "\"" +
                ", \"activeSolutionTextBox\": \"" + JsonText(activeSolutionTextBox.Text) + "\"" +

                ", \"extraHazard2AreaIncludeno1TextBox\": \"" + JsonText(extraHazard2AreaIncludeno1TextBox.Text) + "\"" +
                ", \"extraHazard2AreaIncludeno2TextBox\": \"" + JsonText(extraHazard2AreaIncludeno2TextBox.Text) + "\"" +
                ", \"extraHazard2AreaIncludeno3TextBox\": \"" + JsonText(extraHazard2AreaIncludeno3TextBox.Text) + "\"" +
                ", \"extraHazard2no11Radio\": " + extraHazard2no11Radio.Checked.ToString().ToLower() +
                ", \"extraHazard2no12Radio\": " + extraHazard2no12Radio.Checked.ToString().ToLower() +
                ", \"extraHazard2no21Radio\": " + extraHazard2no21Radio.Checked.ToString().ToLower() +
                ", \"extraHazard2no22Radio\": " + extraHazard2no22Radio.Checked.ToString().ToLower() +
                ", \"extraHazard2no31Radio\": " + extraHazard2no31Radio.Checked.ToString().ToLower() +
                ", \"extraHazard2no32Radio\": " + extraHazard2no32Radio.Checked.ToString().ToLower() +
                ", \"extraHazard2no1percentTextBox\": \"" + JsonText(extraHazard2no1percentTextBox.Text) + "\"" +
                ", \"extraHazard2no2percentTextBox\": \"" + JsonText(extraHazard2no2percentTextBox.Text) + "\"" +
                ", \"extraHazard2no3percentTextBox\": \"" + JsonText(extraHazard2no3percentTextBox.Text) + "\"" +
                ", \"extraHazard2no1appiedComboBox\": " + extraHazard2no1appiedComboBox.SelectedIndex.ToString() +
                ", \"extraHazard2no2appiedComboBox\": " + extraHazard2no2appiedComboBox.SelectedIndex.ToString() +
                ", \"extraHazard2no3appiedComboBox\": " + extraHazard2no3appiedComboBox.SelectedIndex.ToString() +
                ", \"extraHazard2no1resultTextBox\": \"" + JsonText(extraHazard2no1resultTextBox.Text) + "\"" +
                ", \"extraHazard2no2resultTextBox\": \"" + JsonText(extraHazard2no2resultTextBox.Text) + "\"" +
                ", \"extraHazard2no3resultTextBox\": \"" + JsonText(extraHazard2no3resultTextBox.Text) + "\"" +
                ", \"extraHazard2no1reachTextBox\": \"" + JsonText(extraHazard2no1reachTextBox.Text) + "\"" +
                ", \"extraHazard2no2reachTextBox\": \"" + JsonText(extraHazard2no2reachTextBox.Text) + "\"" +
                ", \"extraHazard2no3reachTextBox\": \"" + JsonText(extraHazard2no3reachTextBox.Text) + "\"" +

                ", \"extraHazard1AreaIncludeno1TextBox\": \"" + JsonText(extraHazard1AreaIncludeno1TextBox.Text) + "\"" +
                ", \"extraHazard1AreaIncludeno2TextBox\": \"" + JsonText(extraHazard1AreaIncludeno2TextBox.Text) + "\"" +
                ", \"extraHazard1AreaIncludeno3TextBox\": \"" + JsonText(extraHazard1AreaIncludeno3TextBox.Text) + "\"" +
                ", \"extraHazard1no11Radio\": " + extraHazard1no11Radio.Checked.ToString().ToLower() +
                ", \"extraHazard1no12Radio\": " + extraHazard1no12Radio.Checked.ToString().ToLower() +
                ", \"extraHazard1no21Radio\": " + extraHazard1no21Radio.Checked.ToString().ToLower() +
                ", \"extraHazard1no22Radio\": " + extraHazard1no22Radio.Checked.ToString().ToLower() +
                ", \"extraHazard1no31Radio\": " + extraHazard1no31Radio.Checked.ToString().ToLower() +
                ", \"extraHazard1no32Radio\": " + extraHazard1no32Radio.Checked.ToString().ToLower() +
                ", \"extraHazard1no1percentTextBox\": \"" + JsonText(extraHazard1no1percentTextBox.Text) + "\"" +
                ", \"extraHazard1no2percentTextBox\": \"" + JsonText(extraHazard1no2percentTextBox.Text) + "\"" +
                ", \"extraHazard1no3percentTextBox\": \"" + JsonText(extraHazard1no3percentTextBox.Text) + "\"" +
                ", \"extraHazard1no1appiedComboBox\": " + extraHazard1no1appiedComboBox.SelectedIndex.ToString() +
                ", \"extraHazard1no2appiedComboBox\": " + extraHazard1no2appiedComboBox.SelectedIndex.ToString() +
                ", \"extraHazard1no3appiedComboBox\": " + extraHazard1no3appiedComboBox.SelectedIndex.ToString() +
                ", \"extraHazard1no1resultTextBox\": \"" + JsonText(extraHazard1no1resultTextBox.Text) + "\"" +
                ", \"extraHazard1no2resultTextBox\": \"" + JsonText(extraHazard1no2resultTextBox.Text) + "\"" +
                ", \"extraHazard1no3resultTextBox\": \"" + JsonText(extraHazard1no3resultTextBox.Text) + "\"" +
                ", \"extraHazard1no1reachTextBox\": \"" + JsonText(extraHazard1no1reachTextBox.Text) + "\"" +
                ", \"extraHazard1no2reachTextBox\": \"" + JsonText(extraHazard1no2reachTextBox.Text) + "\"" +
                ", \"extraHazard1no3reachTextBox\": \"" + JsonText(extraHazard1no3reachTextBox.Text) + "\"" +

                ", \"ordinaryHazard1AreaIncludeno1TextBox\": \"" + JsonText(ordinaryHazard1AreaIncludeno1TextBox.Text) + "\"" +
                ", \"ordinaryHazard1AreaIncludeno2TextBox\": \"" + JsonText(ordinaryHazard1AreaIncludeno2TextBox.Text) + "\"" +
                ", \"ordinaryHazard1AreaIncludeno3TextBox\": \"" + JsonText(ordinaryHazard1AreaIncludeno3TextBox.Text) + "\"" +
                ", \"ordinaryHazard1no11Radio\": " + ordinaryHazard1no11Radio.Checked.ToString().ToLower() +
                ", \"ordinaryHazard1no12Radio\": " + ordinaryHazard1no12Radio.Checked.ToString().ToLower() +
                ", \"ordinaryHazard1no21Radio\": " + ordinaryHazard1no21Radio.Checked.ToString().ToLower() +
                ", \"ordinaryHazard1no22Radio\": " + ordinaryHazard1no22Radio.Checked.ToString().ToLower() +
                ", \"ordinaryHazard1no31Radio\": " + ordinaryHazard1no31Radio.Checked.ToString().ToLower() +
                ", \"ordinaryHazard1no32Radio\": " + ordinaryHazard1no32Radio.Checked.ToString().ToLower() +
                ", \"ordinaryHazard1no1percentTextBox\": \"" + JsonText(ordinaryHazard1no1percentTextBox.Text) + "\"" +
                ", \"ordinaryHazard1no2percentTextBox\": \"" + JsonText(ordinaryHazard1no2percentTextBox.Text) + "\"" +
                ", \"ordinaryHazard1no3percentTextBox\": \"" + JsonText(ordinaryHazard1no3percentTextBox.Text) + "\"" +
                ", \"ordinaryHazard1no1appiedComboBox\": " + ordinaryHazard1no1appiedComboBox.SelectedIndex.ToString() +
                ", \"ordinaryHazard1no2appiedComboBox\": " + ordinaryHazard1no2appiedComboBox.SelectedIndex.ToString() +
                ", \"ordinaryHazard1no3appiedComboBox\": " + ordinaryHazard1no3appiedComboBox.SelectedIndex.ToString() +
                ", \"ordinaryHazard1no1resultTextBox\": \"" + JsonText(ordinaryHazard1no1resultTextBox.Text) + "\"" +
                ", \"ordinaryHazard1no2resultTextBox\": \"" + JsonText(ordinaryHazard1no2resultTextBox.Text) + "\"" +
                ", \"ordinaryHazard1no3resultTextBox\": \"" + JsonText(ordinaryHazard1no3resultTextBox.Text) + "\"" +
                ", \"ordinaryHazard1no1reachTextBox\": \"" + JsonText(ordinaryHazard1no1reachTextBox.Text) + "\"" +
                ", \"ordinaryHazard1no2reachTextBox\": \"" + JsonText(ordinaryHazard1no2reachTextBox.Text) + "\"" +
                ", \"ordinaryHazard1no3reachTextBox\": \"" + JsonText(ordinaryHazard1no3reachTextBox.Text) + "\"" +

                ", \"ordinaryHazard2AreaIncludeno1TextBox\": \"" + JsonText(ordinaryHazard2AreaIncludeno1TextBox.Text) + "\"" +
                ", \"ordinaryHazard2AreaIncludeno2TextBox\": \"" + JsonText(ordinaryHazard2AreaIncludeno2TextBox.Text) + "\"" +
                ", \"ordinaryHazard2AreaIncludeno3TextBox\": \"" + JsonText(ordinaryHazard2AreaIncludeno3TextBox.Text) + "\"" +
                ", \"ordinaryHazard2no11Radio\": " + ordinaryHazard2no11Radio.Checked.ToString().ToLower() +
                ", \"ordinaryHazard2no12Radio\": " + ordinaryHazard2no12Radio.Checked.ToString().ToLower() +
                ", \"ordinaryHazard2no21Radio\": " + ordinaryHazard2no21Radio.Checked.ToString().ToLower() +
                ", \"ordinaryHazard2no22Radio\": " + ordinaryHazard2no22Radio.Checked.ToString().ToLower() +
                ", \"ordinaryHazard2no31Radio\": " + ordinaryHazard2no31Radio.Checked.ToString().ToLower() +
                ", \"ordinaryHazard2no32Radio\": " + ordinaryHazard2no32Radio.Checked.ToString().ToLower() +
                ", \"ordinaryHazard2no1percentTextBox\": \"" + JsonText(ordinaryHazard2no1percentTextBox.Text) + "\"" +
                ", \"ordinaryHazard2no2percentTextBox\": \"" + JsonText(ordinaryHazard2no2percentTextBox.Text) + "\"" +
                ", \"ordinaryHazard2no3percentTextBox\": \"" + JsonText(ordinaryHazard2no3percentTextBox.Text) + "\"" +
                ", \"ordinaryHazard2no1appiedComboBox\": " + ordinaryHazard2no1appiedComboBox.SelectedIndex.ToString() +
                ", \"ordinaryHazard2no2appiedComboBox\": " + ordinaryHazard2no2appiedComboBox.SelectedIndex.ToString() +
                ", \"ordinaryHazard2no3appiedComboBox\": " + ordinaryHazard2no3appiedComboBox.SelectedIndex.ToString() +
                ", \"ordinaryHazard2no1resultTextBox\": \"" + JsonText(ordinaryHazard2no1resultTextBox.Text) + "\"" +
                ", \"ordinaryHazard2no2resultTextBox\": \"" + JsonText(ordinaryHazard2no2resultTextBox.Text) + "\"" +
                ", \"ordinaryHazard2no3resultTextBox\": \"" + JsonText(ordinaryHazard2no3resultTextBox.Text) + "\"" +
                ", \"ordinaryHazard2no1reachTextBox\": \"" + JsonText(ordinaryHazard2no1reachTextBox.Text) + "\"" +
                ", \"ordinaryHazard2no2reachTextBox\": \"" + JsonText(ordinaryHazard2no2reachTextBox.Text) + "\"" +
                ", \"ordinaryHazard2no3reachTextBox\": \"" + JsonText(ordinaryHazard2no3reachTextBox.Text) + "\"" +

                ", \"lightHazardAreaIncludeno1TextBox\": \"" + JsonText(lightHazardAreaIncludeno1TextBox.Text) + "\"" +
                ", \"lightHazardAreaIncludeno2TextBox\": \"" + JsonText(lightHazardAreaIncludeno2TextBox.Text) + "\"" +
                ", \"lightHazardAreaIncludeno3TextBox\": \"" + JsonText(lightHazardAreaIncludeno3TextBox.Text) + "\"" +
                ", \"lightHazardno11Radio\": " + lightHazardno11Radio.Checked.ToString().ToLower() +
                ", \"lightHazardno12Radio\": " + lightHazardno12Radio.Checked.ToString().ToLower() +
                ", \"lightHazardno21Radio\": " + lightHazardno21Radio.Checked.ToString().ToLower() +
                ", \"lightHazardno22Radio\": " + lightHazardno22Radio.Checked.ToString().ToLower() +
                ", \"lightHazardno31Radio\": " + lightHazardno31Radio.Checked.ToString().ToLower() +
                ", \"lightHazardno32Radio\": " + lightHazardno32Radio.Checked.ToString().ToLower() +
                ", \"lightHazardno1percentTextBox\": \"" + JsonText(lightHazardno1percentTextBox.Text) + "\"" +
                ", \"lightHazardno2percentTextBox\": \"" + JsonText(lightHazardno2percentTextBox.Text) + "\"" +
                ", \"lightHazardno3percentTextBox\": \"" + JsonText(lightHazardno3percentTextBox.Text) + "\"" +
                ", \"lightHazardno1appiedComboBox\": " + lightHazardno1appiedComboBox.SelectedIndex.ToString() +
                ", \"lightHazardno2appiedComboBox\": " + lightHazardno2appiedComboBox.SelectedIndex.ToString() +
                ", \"lightHazardno3appiedComboBox\": " + lightHazardno3appiedComboBox.SelectedIndex.ToString() +
                ", \"lightHazardno1resultTextBox\": \"" + JsonText(lightHazardno1resultTextBox.Text) + "\"" +
                ", \"lightHazardno2resultTextBox\": \"" + JsonText(lightHazardno2resultTextBox.Text) + "\"" +
                ", \"lightHazardno3resultTextBox\": \"" + JsonText(lightHazardno3resultTextBox.Text) + "\"" +
                ", \"lightHazardno1reachTextBox\": \"" + JsonText(lightHazardno1reachTextBox.Text) + "\"" +
                ", \"lightHazardno2reachTextBox\": \"" + JsonText(lightHazardno2reachTextBox.Text) + "\"" +
                ", \"lightHazardno3reachTextBox\": \"" + JsonText(lightHazardno3reachTextBox.Text) + "\"" +

                ", \"residentialAreaIncludeno1TextBox\": \"" + JsonText(residentialAreaIncludeno1TextBox.Text) + "\"" +
                ", \"residentialAreaIncludeno2TextBox\": \"" + JsonText(residentialAreaIncludeno2TextBox.Text) + "\"" +
                ", \"residentialAreaIncludeno3TextBox\": \"" + JsonText(residentialAreaIncludeno3TextBox.Text) + "\"" +
                ", \"residentialno1reachTextBox\": \"" + JsonText(residentialno1reachTextBox.Text) + "\"" +
                ", \"residentialno2reachTextBox\": \"" + JsonText(residentialno2reachTextBox.Text) + "\"" +
                ", \"residentialno3reachTextBox\": \"" + JsonText(residentialno3reachTextBox.Text) + "\"" +

                ", \"standpipeNFPA13ComboBox\": " + standpipeNFPA13ComboBox.SelectedIndex.ToString() +
                ", \"standpipeintBuildingCodeComboBox\": " + standpipeintBuildingCodeComboBox.SelectedIndex.ToString() +
                ", \"standpipelocBuildingCodeTextBox\": \"" + JsonText(standpipelocBuildingCodeTextBox.Text) + "\"" +
                ", \"standpipeactiveSolutionTextBox\": \"" + JsonText(standpipeactiveSolutionTextBox.Text) + "\"" +
                ", \"standpipeBuildingHeightTextBox\": \"" + JsonText(standpipeBuildingHeightTextBox.Text) + "\"" +
                ", \"standpipeTotslBuildingAreaTextBox\": \"" + JsonText(standpipeTotslBuildingAreaTextBox.Text) + "\"" +
                ", \"standpipeClassno1ComboBox\": " + standpipeClassno1ComboBox.SelectedIndex.ToString() +
                ", \"standpipeTypeno1ComboBox\": " + standpipeTypeno1ComboBox.SelectedIndex.ToString() +

                ", \"staticTextBox\": \"" + JsonText(staticTextBox.Text) + "\"" +
                ", \"residual11TextBox\": \"" + JsonText(residual11TextBox.Text) + "\"" +
                ", \"residual12TextBox\": \"" + JsonText(residual12TextBox.Text) + "\"" +
                ", \"residual21TextBox\": \"" + JsonText(residual21TextBox.Text) + "\"" +
                ", \"residual22TextBox\": \"" + JsonText(residual22TextBox.Text) + "\"" +

                ", \"dateDayTextBox\": \"" + JsonText(dateDayTextBox.Text) + "\"" +
                ", \"dateMonthTextBox\": \"" + JsonText(dateMonthTextBox.Text) + "\"" +
                ", \"dateYearTextBox\": \"" + JsonText(dateYearTextBox.Text) + "\"" +
                ", \"streetLocationTextBox\": \"" + JsonText(streetLocationTextBox.Text) + "\"" +
                ", \"cityLocationTextBox\": \"" + JsonText(cityLocationTextBox.Text) + "\"" +
                ", \"stateLocationTextBox\": \"" + JsonText(stateLocationTextBox.Text) + "\"" +

                ", \"electricalCheckBox\": " + electricalCheckBox.Checked.ToString().ToLower() +
                ", \"dieselCheckBox\": " + dieselCheckBox.Checked.ToString().ToLower() +
                ", \"jockeyCheckBox\": " + jockeyCheckBox.Checked.ToString().ToLower() +

                ", \"mainpump1TextBox\": \"" + JsonText(mainpump1TextBox.Text) + "\"" +
                ", \"mainpump2TextBox\": \"" + JsonText(mainpump2TextBox.Text) + "\"" +
                ", \"jockeypump1TextBox\": \"" + JsonText(jockeypump1TextBox.Text) + "\"" +
                ", \"jockeypump2TextBox\": \"" + JsonText(jockeypump2TextBox.Text) + "\"" +

                ", \"notes1TextBox\": \"" + JsonText(notes1TextBox.Text) + "\"" +

                ", \"extra1CheckBox\": " + extra1CheckBox.Checked.ToString().ToLower() +
                ", \"extra2CheckBox\": " + extra2CheckBox.Checked.ToString().ToLower() +
                ", \"extra3CheckBox\": " + extra3CheckBox.Checked.ToString().ToLower() +
                ", \"extra4CheckBox\": " + extra4CheckBox.Checked.ToString().ToLower() +
                ", \"extra5CheckBox\": " + extra5CheckBox.Checked.ToString().ToLower() +
                ", \"extra6CheckBox\": " + extra6CheckBox.Checked.ToString().ToLower() +
                ", \"extra7CheckBox\": " + extra7CheckBox.Checked.ToString().ToLower() +
                ", \"extra8CheckBox\": " + extra8CheckBox.Checked.ToString().ToLower() +
                ", \"extaNotesTextBox\": \"" + JsonText(extaNotesTextBox.Text) + "\"" +

                ", \"fontstyleComboBox\": " + fontstyleComboBox.SelectedIndex.ToString() +
                ", \"fontheight1TextBox\": \"" + JsonText(fontheight1TextBox.Text) + "\"" +
                ", \"fontheight2TextBox\": \"" + JsonText(fontheight2TextBox.Text) + "\"" +
                ", \"fontheight3TextBox\": \"" + JsonText(fontheight3TextBox.Text) + "\"" +
                ", \"fontheight4TextBox\": \"" + JsonText(fontheight4TextBox.Text) + "\"" +
                ", \"numericUpDown1\": " + numericUpDown1.Value.ToString() +
                ", \"numericUpDown2\": " + numericUpDown2.Value.ToString() +
                ", \"numericUpDown3\": " + numericUpDown3.Value.ToString() +
                ", \"numericUpDown4\": " + numericUpDown4.Value.ToString() +
                ", \"numericUpDown5\": " + numericUpDown5.Value.ToString() +
                ", \"numericUpDown6\": " + numericUpDown6.Value.ToString() +
                ", \"numericUpDown7\": " + numericUpDown7.Value.ToString() +
                ", \"colorDialog1\": \"" + colorDialog1.ToString() + "\"" +

                ", \"systemPipingTableNumeric\": " + systemPipingTableNumeric.Value.ToString() +
                ", \"systemFittingTableNumeric\": " + systemFittingTableNumeric.Value.ToString() +
                ", \"standpipePipingTableNumeric\": " + standpipePipingTableNumeric.Value.ToString() +
                ", \"standpipeFittingTableNumeric\": " + standpipeFittingTableNumeric.Value.ToString() +

                ", \"materialComboxSystemPipingSelected\": [" + string.Join(", ", changes.materialComboxSystemPipingSelected) + "]" +
                ", \"typeCombosSystemPipingSelected\": [" + string.Join(", ", changes.typeCombosSystemPipingSelected) + "]" +
                ", \"startSizeCombosSystemPipingSelected\": [" + string.Join(", ", changes.startSizeCombosSystemPipingSelected) + "]" +
                ", \"endSizeCombosSystemPipingSelected\": [" + string.Join(", ", changes.endSizeCombosSystemPipingSelected) + "]" +
                ", \"schCombosSystemPipingSelected\": [" + string.Join(", ", changes.schCombosSystemPipingSelected) + "]" +
                ", \"techCombosSystemPipingSelected\": [" + string.Join(", ", changes.techCombosSystemPipingSelected) + "]" +

                ", \"materialComboxSystemFittingSelected\": [" + string.Join(", ", changes.materialComboxSystemFittingSelected) + "]" +
                ", \"typeCombosSystemFittingSelected\": [" + string.Join(", ", changes.typeCombosSystemFittingSelected) + "]" +
                ", \"startSizeCombosSystemFittingSelected\": [" + string.Join(", ", changes.startSizeCombosSystemFittingSelected) + "]" +
                ", \"endSizeCombosSystemFittingSelected\": [" + string.Join(", ", changes.endSizeCombosSystemFittingSelected) + "]" +

                ", \"materialComboxStandpipePipingSelected\": [" + string.Join(", ", changes.materialComboxStandpipePipingSelected) + "]" +
                ", \"typeCombosStandpipePipingSelected\": [" + string.Join(", ", changes.typeCombosStandpipePipingSelected) + "]" +
                ", \"startSizeCombosStandpipePipingSelected\": [" + string.Join(", ", changes.startSizeCombosStandpipePipingSelected) + "]" +
                ", \"endSizeCombosStandpipePipingSelected\": [" + string.Join(", ", changes.endSizeCombosStandpipePipingSelected) + "]" +
                ", \"schCombosStandpipePipingSelected\": [" + string.Join(", ", changes.schCombosStandpipePipingSelected) + "]" +
                ", \"techCombosStandpipePipingSelected\": [" + string.Join(", ", changes.techCombosStandpipePipingSelected) + "]" +

                ", \"materialComboxStandpipeFittingSelected\": [" + string.Join(", ", changes.materialComboxStandpipeFittingSelected) + "]" +
                ", \"typeCombosStandpipeFittingSelected\": [" + string.Join(", ", changes.typeCombosStandpipeFittingSelected) + "]" +
                ", \"startSizeCombosStandpipeFittingSelected\": [" + string.Join(", ", changes.startSizeCombosStandpipeFittingSelected) + "]" +
                ", \"endSizeCombosStandpipeFittingSelected\": [" + string.Join(", ", changes.endSizeCombosStandpipeFittingSelected) + "]" +
                " }";

            // WriteAllText creates the file or overwrites it completely, so nothing from an
            // earlier save is kept. Rows beyond the current counts are saved as 0 in every array.
            File.WriteAllText(fileToSave, json);
        }        
        /// <summary>
        /// A text box's text as the body of a JSON string: backslashes and quotes are escaped, so a
        /// typed quote such as 2" does not end the value. GetJsonValue undoes both.
        /// </summary>
        static string JsonText(string text) => text.Replace("\\", "\\\\").Replace("\"", "\\\"");
    }
}
