/*
 * Resets the project's saved form values to blanks, moves the form between tab pages 0 to 5 when a
 * navigation button is clicked, and converts area and length text between imperial and metric
 * units. The reset fills a JSONcreator with empty values but writes a separate literal JSON string
 * to the path in fileToSave, then calls AccessJsonValues once the write has finished. Each
 * navigation handler runs the same three steps: clear_panels, then recolouring its own panel and
 * button, then setting mainTabControl.SelectedTab to a fixed page. The four converters each parse
 * text as float, scale it by one fixed factor, round to two decimals and return text, and they
 * share no state with each other or with the form.
 */
using System;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;
using Acad = Autodesk.AutoCAD.ApplicationServices.Application;
using Autodesk.AutoCAD.ApplicationServices;
using NorbeDor;

namespace Form1
{
    public partial class FormProj : Form
    {
        /// <summary>
        /// Overwrites fileToSave with blank values and then reloads through AccessJsonValues.
        /// File.WriteAllText creates the file if it is missing and otherwise replaces its whole
        /// content, so nothing from the earlier save is merged in. A null fileToSave makes
        /// WriteAllText throw ArgumentNullException, and a path into a missing folder throws
        /// DirectoryNotFoundException. Neither is caught here, so the exception reaches whatever
        /// called the reset.
        /// </summary>
        private void updateJSONreset()
        {

            // alldata is filled with the blank state for every field: false for check boxes and
            // radios, an empty string for text boxes, -1 for combo box indexes and 0 for numeric
            // up-downs.
            JSONcreator alldata = new JSONcreator();

            // All four system type boxes are cleared together, so after a reset no system type is
            // chosen.
            alldata.wetCheckBox = false;
            alldata.dryCheckBox = false;
            alldata.preactionCheckBox = false;
            alldata.delugeCheckBox = false;
            // Every radio value from newBuildingRadio down to nonRadio becomes false, so none of
            // them reads as selected after a reset.
            alldata.newBuildingRadio = false;
            alldata.existingBuildingRadio = false;
            alldata.DesigningRadio = false;
            alldata.installingRadio = false;
            alldata.singleRadio = false;
            alldata.doubleRadio = false;
            alldata.nonRadio = false;
            // Text fields get an empty string, never null, which is the same "" that each matching
            // key has in the written string.
            alldata.descriptionTextBox = "";
            alldata.storeyTextBox = "";
            alldata.heightTextBox = "";
            alldata.constructionTextBox = "";
            alldata.OccupancyTextBox = "";
            alldata.buildingCodeTextBox = "";
            // -1 is the combo box index that means no item is selected, so a reset leaves these
            // lists showing nothing.
            alldata.NFPA13ComboBox = -1;
            alldata.NFPA13DComboBox = -1;
            alldata.NFPA13RComboBox = -1;
            alldata.intBuildingCodeComboBox = -1;
            alldata.locBuildingCodeTextBox = "";
            alldata.activeSolutionTextBox = "";
            // The extraHazard2 block, and the extraHazard1, ordinaryHazard1, ordinaryHazard2 and
            // lightHazard blocks after it, share one layout of three rows. Each row has an
            // AreaInclude text, two radios, a percent text, an appiedComboBox index, a result text
            // and a reach text, which is twenty-one fields per block, and each block resets them
            // the same way.
            alldata.extraHazard2AreaIncludeno1TextBox = "";
            alldata.extraHazard2AreaIncludeno2TextBox = "";
            alldata.extraHazard2AreaIncludeno3TextBox = "";
            // Each row has two radios, no11 and no12 for row 1 up to no31 and no32 for row 3, and
            // both are cleared so that no row keeps either option.
            alldata.extraHazard2no11Radio = false;
            alldata.extraHazard2no12Radio = false;
            alldata.extraHazard2no21Radio = false;
            alldata.extraHazard2no22Radio = false;
            alldata.extraHazard2no31Radio = false;
            alldata.extraHazard2no32Radio = false;
            alldata.extraHazard2no1percentTextBox = "";
            alldata.extraHazard2no2percentTextBox = "";
            alldata.extraHazard2no3percentTextBox = "";
            alldata.extraHazard2no1appiedComboBox = -1;
            alldata.extraHazard2no2appiedComboBox = -1;
            alldata.extraHazard2no3appiedComboBox = -1;
            alldata.extraHazard2no1resultTextBox = "";
            alldata.extraHazard2no2resultTextBox = "";
            alldata.extraHazard2no3resultTextBox = "";
            alldata.extraHazard2no1reachTextBox = "";
            alldata.extraHazard2no2reachTextBox = "";
            alldata.extraHazard2no3reachTextBox = "";
            alldata.extraHazard1AreaIncludeno1TextBox = "";
            alldata.extraHazard1AreaIncludeno2TextBox = "";
            alldata.extraHazard1AreaIncludeno3TextBox = "";
            alldata.extraHazard1no11Radio = false;
            alldata.extraHazard1no12Radio = false;
            alldata.extraHazard1no21Radio = false;
            alldata.extraHazard1no22Radio = false;
            alldata.extraHazard1no31Radio = false;
            alldata.extraHazard1no32Radio = false;
            alldata.extraHazard1no1percentTextBox = "";
            alldata.extraHazard1no2percentTextBox = "";
            alldata.extraHazard1no3percentTextBox = "";
            alldata.extraHazard1no1appiedComboBox = -1;
            alldata.extraHazard1no2appiedComboBox = -1;
            alldata.extraHazard1no3appiedComboBox = -1;
            alldata.extraHazard1no1resultTextBox = "";
            alldata.extraHazard1no2resultTextBox = "";
            alldata.extraHazard1no3resultTextBox = "";
            alldata.extraHazard1no1reachTextBox = "";
            alldata.extraHazard1no2reachTextBox = "";
            alldata.extraHazard1no3reachTextBox = "";
            alldata.ordinaryHazard1AreaIncludeno1TextBox = "";
            alldata.ordinaryHazard1AreaIncludeno2TextBox = "";
            alldata.ordinaryHazard1AreaIncludeno3TextBox = "";
            alldata.ordinaryHazard1no11Radio = false;
            alldata.ordinaryHazard1no12Radio = false;
            alldata.ordinaryHazard1no21Radio = false;
            alldata.ordinaryHazard1no22Radio = false;
            alldata.ordinaryHazard1no31Radio = false;
            alldata.ordinaryHazard1no32Radio = false;
            alldata.ordinaryHazard1no1percentTextBox = "";
            alldata.ordinaryHazard1no2percentTextBox = "";
            alldata.ordinaryHazard1no3percentTextBox = "";
            alldata.ordinaryHazard1no1appiedComboBox = -1;
            alldata.ordinaryHazard1no2appiedComboBox = -1;
            alldata.ordinaryHazard1no3appiedComboBox = -1;
            alldata.ordinaryHazard1no1resultTextBox = "";
            alldata.ordinaryHazard1no2resultTextBox = "";
            alldata.ordinaryHazard1no3resultTextBox = "";
            alldata.ordinaryHazard1no1reachTextBox = "";
            alldata.ordinaryHazard1no2reachTextBox = "";
            alldata.ordinaryHazard1no3reachTextBox = "";
            alldata.ordinaryHazard2AreaIncludeno1TextBox = "";
            alldata.ordinaryHazard2AreaIncludeno2TextBox = "";
            alldata.ordinaryHazard2AreaIncludeno3TextBox = "";
            alldata.ordinaryHazard2no11Radio = false;
            alldata.ordinaryHazard2no12Radio = false;
            alldata.ordinaryHazard2no21Radio = false;
            alldata.ordinaryHazard2no22Radio = false;
            alldata.ordinaryHazard2no31Radio = false;
            alldata.ordinaryHazard2no32Radio = false;
            alldata.ordinaryHazard2no1percentTextBox = "";
            alldata.ordinaryHazard2no2percentTextBox = "";
            alldata.ordinaryHazard2no3percentTextBox = "";
            alldata.ordinaryHazard2no1appiedComboBox = -1;
            alldata.ordinaryHazard2no2appiedComboBox = -1;
            alldata.ordinaryHazard2no3appiedComboBox = -1;
            alldata.ordinaryHazard2no1resultTextBox = "";
            alldata.ordinaryHazard2no2resultTextBox = "";
            alldata.ordinaryHazard2no3resultTextBox = "";
            alldata.ordinaryHazard2no1reachTextBox = "";
            alldata.ordinaryHazard2no2reachTextBox = "";
            alldata.ordinaryHazard2no3reachTextBox = "";
            // lightHazard repeats the same twenty-one-field layout as the hazard blocks before it,
            // and the written string lists its keys in the same order.
            alldata.lightHazardAreaIncludeno1TextBox = "";
            alldata.lightHazardAreaIncludeno2TextBox = "";
            alldata.lightHazardAreaIncludeno3TextBox = "";
            alldata.lightHazardno11Radio = false;
            alldata.lightHazardno12Radio = false;
            alldata.lightHazardno21Radio = false;
            alldata.lightHazardno22Radio = false;
            alldata.lightHazardno31Radio = false;
            alldata.lightHazardno32Radio = false;
            alldata.lightHazardno1percentTextBox = "";
            alldata.lightHazardno2percentTextBox = "";
            alldata.lightHazardno3percentTextBox = "";
            alldata.lightHazardno1appiedComboBox = -1;
            alldata.lightHazardno2appiedComboBox = -1;
            alldata.lightHazardno3appiedComboBox = -1;
            alldata.lightHazardno1resultTextBox = "";
            alldata.lightHazardno2resultTextBox = "";
            alldata.lightHazardno3resultTextBox = "";
            alldata.lightHazardno1reachTextBox = "";
            alldata.lightHazardno2reachTextBox = "";
            alldata.lightHazardno3reachTextBox = "";
            // The residential block has only the AreaInclude and reach texts for its three rows,
            // with no radios, percent, appiedComboBox or result fields. The written string carries
            // that same shorter set of six keys.
            alldata.residentialAreaIncludeno1TextBox = "";
            alldata.residentialAreaIncludeno2TextBox = "";
            alldata.residentialAreaIncludeno3TextBox = "";
            alldata.residentialno1reachTextBox = "";
            alldata.residentialno2reachTextBox = "";
            alldata.residentialno3reachTextBox = "";
            // standpipeNFPA13ComboBox and standpipeintBuildingCodeComboBox are separate fields
            // from NFPA13ComboBox and intBuildingCodeComboBox above, and both sets go to -1
            // independently.
            alldata.standpipeNFPA13ComboBox = -1;
            alldata.standpipeintBuildingCodeComboBox = -1;
            alldata.standpipelocBuildingCodeTextBox = "";
            alldata.standpipeactiveSolutionTextBox = "";
            alldata.standpipeBuildingHeightTextBox = "";
            alldata.standpipeTotslBuildingAreaTextBox = "";
            // standpipeNumberUpDown and the class and type indexes 2 to 5 are set on alldata, but
            // the written string has no keys for them. The string lists only
            // standpipeClassno1ComboBox and standpipeTypeno1ComboBox, so after a reset the file
            // holds no entry for the others.
            alldata.standpipeNumberUpDown = 0;
            alldata.standpipeClassno1ComboBox = -1;
            alldata.standpipeClassno2ComboBox = -1;
            alldata.standpipeClassno3ComboBox = -1;
            alldata.standpipeClassno4ComboBox = -1;
            alldata.standpipeClassno5ComboBox = -1;
            alldata.standpipeTypeno1ComboBox = -1;
            alldata.standpipeTypeno2ComboBox = -1;
            alldata.standpipeTypeno3ComboBox = -1;
            alldata.standpipeTypeno4ComboBox = -1;
            alldata.standpipeTypeno5ComboBox = -1;
            // staticTextBox and the four residual fields hold text, so they reset to empty strings
            // rather than 0, and the string stores them as empty strings too.
            alldata.staticTextBox = "";
            alldata.residual11TextBox = "";
            alldata.residual12TextBox = "";
            alldata.residual21TextBox = "";
            alldata.residual22TextBox = "";
            // The date is kept as three separate text parts, and all three are cleared, so no
            // partial day, month or year is left after a reset.
            alldata.dateDayTextBox = "";
            alldata.dateMonthTextBox = "";
            alldata.dateYearTextBox = "";
            alldata.streetLocationTextBox = "";
            alldata.cityLocationTextBox = "";
            alldata.stateLocationTextBox = "";
            // The three pump check boxes and the four pump text fields are reset side by side, so
            // no pump type stays ticked with its text emptied, or the other way round.
            alldata.electricalCheckBox = false;
            alldata.dieselCheckBox = false;
            alldata.jockeyCheckBox = false;
            alldata.mainpump1TextBox = "";
            alldata.mainpump2TextBox = "";
            alldata.jockeypump1TextBox = "";
            alldata.jockeypump2TextBox = "";
            alldata.notes1TextBox = "";
            // The order of assignment here has no effect on the file, because only the string is
            // written. In the string the keys run from extra1CheckBox to extra8CheckBox in order.
            alldata.extra1CheckBox = false;
            alldata.extra2CheckBox = false;
            alldata.extra8CheckBox = false;
            alldata.extra3CheckBox = false;
            alldata.extra4CheckBox = false;
            alldata.extra5CheckBox = false;
            alldata.extra6CheckBox = false;
            alldata.extra7CheckBox = false;
            alldata.extaNotesTextBox = "";
            // fontheight1ComboBox to fontheight4ComboBox take strings rather than indexes, so they
            // reset to "" while fontstyleComboBox resets to -1.
            alldata.fontstyleComboBox = -1;
            alldata.fontheight1ComboBox = "";
            alldata.fontheight2ComboBox = "";
            alldata.fontheight3ComboBox = "";
            alldata.fontheight4ComboBox = "";
            // All seven numericUpDown values reset to 0, and the written string gives
            // numericUpDown1 to numericUpDown7 the same 0.
            alldata.numericUpDown1 = 0;
            alldata.numericUpDown2 = 0;
            alldata.numericUpDown3 = 0;
            alldata.numericUpDown4 = 0;
            alldata.numericUpDown5 = 0;
            alldata.numericUpDown6 = 0;
            alldata.numericUpDown7 = 0;
            // alldata gets Color.White, but the string builds its colorDialog1 value from the
            // ToString text of the form's own colorDialog1 member. The saved colour entry is
            // therefore that member's text, not White.
            alldata.colorDialog1 = Color.White;

            // The key names here do not match the alldata fields one for one. The string has
            // scopeAreaTextBox and scopeFlangeTextBox, which alldata never sets, and it names
            // fontheight1TextBox to fontheight4TextBox where alldata uses fontheight1ComboBox to
            // fontheight4ComboBox. Anything that reads this file by key sees the string's names,
            // so keep them as written unless the reader changes with them.
            String sampleJson = "{ \"wetCheckBox\": false, \"dryCheckBox\": false, " +
                "\"preactionCheckBox\": false, \"delugeCheckBox\": false, " +
                "\"newBuildingRadio\": false, \"existingBuildingRadio\": false, " +
                "\"DesigningRadio\": false, \"installingRadio\": false, \"singleRadio\": false," +
              " \"doubleRadio\": false, \"nonRadio\": false, \"scopeAreaTextBox\": \"\", \"scopeFlangeTextBox\": \"\", " +
                "\"descriptionTextBox\": \"\", \"storeyTextBox\": \"\", \"heightTextBox\": \"\", \"constructionTextBox\": \"\"," +
              " \"OccupancyTextBox\": \"\", \"buildingCodeTextBox\": \"\", \"NFPA13ComboBox\": -1, \"NFPA13DComboBox\": -1, " +
                "\"NFPA13RComboBox\": -1, \"intBuildingCodeComboBox\": -1, \"locBuildingCodeTextBox\": \"\", \"activeSolutionTextBox\": \"\"," +
              " \"extraHazard2AreaIncludeno1TextBox\": \"\", \"extraHazard2AreaIncludeno2TextBox\": \"\", \"extraHazard2AreaIncludeno3TextBox\": \"\"," +
              " \"extraHazard2no11Radio\": false, \"extraHazard2no12Radio\": false, \"extraHazard2no21Radio\": false," +
              " \"extraHazard2no22Radio\": false, \"extraHazard2no31Radio\": false, \"extraHazard2no32Radio\": false, " +
                "\"extraHazard2no1percentTextBox\": \"\", \"extraHazard2no2percentTextBox\": \"\", \"extraHazard2no3percentTextBox\": \"\"," +
              " \"extraHazard2no1appiedComboBox\": -1, \"extraHazard2no2appiedComboBox\": -1, \"extraHazard2no3appiedComboBox\": -1, " +
                "\"extraHazard2no1resultTextBox\": \"\", \"extraHazard2no2resultTextBox\": \"\", \"extraHazard2no3resultTextBox\": \"\"," +
              " \"extraHazard2no1reachTextBox\": \"\", \"extraHazard2no2reachTextBox\": \"\", \"extraHazard2no3reachTextBox\": \"\"," +
              " \"extraHazard1AreaIncludeno1TextBox\": \"\", \"extraHazard1AreaIncludeno2TextBox\": \"\", \"extraHazard1AreaIncludeno3TextBox\": \"\"," +
              " \"extraHazard1no11Radio\": false, \"extraHazard1no12Radio\": false, \"extraHazard1no21Radio\": false, " +
                "\"extraHazard1no22Radio\": false, \"extraHazard1no31Radio\": false, \"extraHazard1no32Radio\": false, " +
                "\"extraHazard1no1percentTextBox\": \"\", \"extraHazard1no2percentTextBox\": \"\", \"extraHazard1no3percentTextBox\": \"\", " +
                "\"extraHazard1no1appiedComboBox\": -1, \"extraHazard1no2appiedComboBox\": -1, \"extraHazard1no3appiedComboBox\": -1, " +
                "\"extraHazard1no1resultTextBox\": \"\", \"extraHazard1no2resultTextBox\": \"\", \"extraHazard1no3resultTextBox\": \"\", " +
                "\"extraHazard1no1reachTextBox\": \"\", \"extraHazard1no2reachTextBox\": \"\", \"extraHazard1no3reachTextBox\": \"\", " +
                "\"ordinaryHazard1AreaIncludeno1TextBox\": \"\", \"ordinaryHazard1AreaIncludeno2TextBox\": \"\", \"ordinaryHazard1AreaIncludeno3TextBox\": \"\"," +
                "\"ordinaryHazard1no11Radio\": false, \"ordinaryHazard1no12Radio\": false, \"ordinaryHazard1no21Radio\": false, " +
                "\"ordinaryHazard1no22Radio\": false, \"ordinaryHazard1no31Radio\": false, \"ordinaryHazard1no32Radio\": false, " +
                "\"ordinaryHazard1no1percentTextBox\": \"\", \"ordinaryHazard1no2percentTextBox\": \"\", \"ordinaryHazard1no3percentTextBox\": \"\", " +
                "\"ordinaryHazard1no1appiedComboBox\": -1, \"ordinaryHazard1no2appiedComboBox\": -1, \"ordinaryHazard1no3appiedComboBox\": -1, " +
                "\"ordinaryHazard1no1resultTextBox\": \"\", \"ordinaryHazard1no2resultTextBox\": \"\", \"ordinaryHazard1no3resultTextBox\": \"\", " +
                "\"ordinaryHazard1no1reachTextBox\": \"\", \"ordinaryHazard1no2reachTextBox\": \"\", \"ordinaryHazard1no3reachTextBox\": \"\", " +
                "\"ordinaryHazard2AreaIncludeno1TextBox\": \"\", \"ordinaryHazard2AreaIncludeno2TextBox\": \"\", \"ordinaryHazard2AreaIncludeno3TextBox\": \"\"," +
                "\"ordinaryHazard2no11Radio\": false, \"ordinaryHazard2no12Radio\": false, \"ordinaryHazard2no21Radio\": false, " +
                "\"ordinaryHazard2no22Radio\": false, \"ordinaryHazard2no31Radio\": false, \"ordinaryHazard2no32Radio\": false, " +
                "\"ordinaryHazard2no1percentTextBox\": \"\", \"ordinaryHazard2no2percentTextBox\": \"\", \"ordinaryHazard2no3percentTextBox\": \"\", " +
                "\"ordinaryHazard2no1appiedComboBox\": -1, \"ordinaryHazard2no2appiedComboBox\": -1, \"ordinaryHazard2no3appiedComboBox\": -1, " +
                "\"ordinaryHazard2no1resultTextBox\": \"\", \"ordinaryHazard2no2resultTextBox\": \"\", \"ordinaryHazard2no3resultTextBox\": \"\", " +
                "\"ordinaryHazard2no1reachTextBox\": \"\", \"ordinaryHazard2no2reachTextBox\": \"\", \"ordinaryHazard2no3reachTextBox\": \"\", " +
                "\"lightHazardAreaIncludeno1TextBox\": \"\", \"lightHazardAreaIncludeno2TextBox\": \"\", \"lightHazardAreaIncludeno3TextBox\": \"\", " +
                "\"lightHazardno11Radio\": false, \"lightHazardno12Radio\": false, \"lightHazardno21Radio\": false, " +
                "\"lightHazardno22Radio\": false, \"lightHazardno31Radio\": false, \"lightHazardno32Radio\": false, " +
                "\"lightHazardno1percentTextBox\": \"\", \"lightHazardno2percentTextBox\": \"\", \"lightHazardno3percentTextBox\": \"\", " +
                "\"lightHazardno1appiedComboBox\": -1, \"lightHazardno2appiedComboBox\": -1, \"lightHazardno3appiedComboBox\": -1, " +
                "\"lightHazardno1resultTextBox\": \"\", \"lightHazardno2resultTextBox\": \"\", \"lightHazardno3resultTextBox\": \"\", " +
                "\"lightHazardno1reachTextBox\": \"\", \"lightHazardno2reachTextBox\": \"\", \"lightHazardno3reachTextBox\": \"\", " +
                "\"residentialAreaIncludeno1TextBox\": \"\", \"residentialAreaIncludeno2TextBox\": \"\", \"residentialAreaIncludeno3TextBox\": \"\", " +
                "\"residentialno1reachTextBox\": \"\", \"residentialno2reachTextBox\": \"\", \"residentialno3reachTextBox\": \"\", " +
                "\"standpipeNFPA13ComboBox\": -1, \"standpipeintBuildingCodeComboBox\": -1, \"standpipelocBuildingCodeTextBox\": \"\", " +
                "\"standpipeactiveSolutionTextBox\": \"\", \"standpipeBuildingHeightTextBox\": \"\", \"standpipeTotslBuildingAreaTextBox\": \"\", \"standpipeClassno1ComboBox\": -1, \"standpipeTypeno1ComboBox\": -1, " +
                "\"staticTextBox\": \"\", \"residual11TextBox\": \"\", \"residual12TextBox\": \"\", \"residual21TextBox\": \"\", \"residual22TextBox\": \"\", " +
                "\"dateDayTextBox\": \"\", \"dateMonthTextBox\": \"\", \"dateYearTextBox\": \"\", \"streetLocationTextBox\": \"\", \"cityLocationTextBox\": \"\", \"stateLocationTextBox\": \"\", " +
                "\"electricalCheckBox\": false, \"dieselCheckBox\": false, \"jockeyCheckBox\": false, \"mainpump1TextBox\": \"\", \"mainpump2TextBox\": \"\", \"jockeypump1TextBox\": \"\", \"jockeypump2TextBox\": \"\", " +
                "\"notes1TextBox\": \"\", \"extra1CheckBox\": false, \"extra2CheckBox\": false, \"extra3CheckBox\": false, \"extra4CheckBox\": false, \"extra5CheckBox\": false, \"extra6CheckBox\": false, \"extra7CheckBox\": false, \"extra8CheckBox\": false, " +
                "\"extaNotesTextBox\": \"\", \"fontstyleComboBox\": -1, \"fontheight1TextBox\": \"\", \"fontheight2TextBox\": \"\", \"fontheight3TextBox\": \"\", \"fontheight4TextBox\": \"\"" +
                ", \"numericUpDown1\": 0, \"numericUpDown2\": 0, \"numericUpDown3\": 0, \"numericUpDown4\": 0, \"numericUpDown5\": 0, \"numericUpDown6\": 0, \"numericUpDown7\": 0, " +
                "\"colorDialog1\": \"" + colorDialog1.ToString() + "\", " +
                "\"systemPipingTableNumeric\": 0, \"systemFittingTableNumeric\": 0, \"standpipePipingTableNumeric\": 0, \"standpipeFittingTableNumeric\": 0," +
                "\"materialComboxSystemPipingSelected\": [], \"typeCombosSystemPipingSelected\": [], \"startSizeCombosSystemPipingSelected\": [], \"endSizeCombosSystemPipingSelected\": [], \"schCombosSystemPipingSelected\": [], \"techCombosSystemPipingSelected\": [], " +
                "\"materialComboxSystemFittingSelected\": []," +
                "\"typeCombosSystemFittingSelected\": []," +
                "\"startSizeCombosSystemFittingSelected\": []," +
                "\"endSizeCombosSystemFittingSelected\": []," +
                "\"materialComboxStandpipePipingSelected\": []," +
                "\"typeCombosStandpipePipingSelected\": []," +
                "\"startSizeCombosStandpipePipingSelected\": []," +
                "\"endSizeCombosStandpipePipingSelected\": []," +
                "\"schCombosStandpipePipingSelected\": []," +
                "\"techCombosStandpipePipingSelected\": []," +
                "\"materialComboxStandpipeFittingSelected\": []," +
                "\"typeCombosStandpipeFittingSelected\": []," +
                "\"startSizeCombosStandpipeFittingSelected\": []," +
                "\"endSizeCombosStandpipeFittingSelected\": [] " +
                "}";


            // The hand-written sampleJson string, not the alldata object filled above, is what
            // gets written to fileToSave; alldata is built and then dropped. A field changed only
            // on alldata never reaches the file, so a new default has to be added to the string as
            // well.
            System.IO.File.WriteAllText(fileToSave, sampleJson);
            // AccessJsonValues runs only after the file is written, so whatever it reads from
            // fileToSave is the blank defaults just saved. If WriteAllText throws, for example on
            // a locked or read-only file, this line is never reached and the form keeps its
            // current values.
            AccessJsonValues();
        }

        /// <summary>
        /// Each navigation handler first calls clear_panels, then marks its own panel and button,
        /// then selects its tab. If clear_panels ran after the marking, the highlight would be
        /// wiped, so the order matters.
        /// </summary>
        private void projectButton_Click(object sender, EventArgs e)
        {
            clear_panels();
            // Blue marks the chosen panel and SteelBlue marks its button. Every handler uses this
            // same pair, so a new page handler should use both colours to match.
            projectPanel.BackColor = Color.Blue;
            projectButton.BackColor = Color.SteelBlue;
            // The tab index is fixed for each button: project 0, system 1, water supply 2,
            // materials 3, extra notes 4 and settings 5. Adding or reordering tab pages in the
            // designer changes which page each button opens.
            mainTabControl.SelectedTab = mainTabControl.TabPages[0];

            
        }

        private void systemButton_Click(object sender, EventArgs e)
        {
            clear_panels();
            systemPanel.BackColor = Color.Blue;
            systemButton.BackColor = Color.SteelBlue;
            // The TabPages indexer throws ArgumentOutOfRangeException when the index is not below
            // the page count, so this handler needs at least two pages in mainTabControl.
            mainTabControl.SelectedTab = mainTabControl.TabPages[1];
            
        }

        private void waterSupplyButton_Click(object sender, EventArgs e)
        {
            clear_panels();
            waterSupplyPanel.BackColor = Color.Blue;
            waterSupplyButton.BackColor = Color.SteelBlue;
            // Setting SelectedTab raises the TabControl's selection events when the page actually
            // changes. Any handler attached to those events therefore runs after this panel and
            // button have already been recoloured.
            mainTabControl.SelectedTab = mainTabControl.TabPages[2];
           
        }

        /// <summary>
        /// This is the materials button handler even though it is named button4_Click. It
        /// highlights materialsPanel and materialsButton and opens tab 3.
        /// </summary>
        private void button4_Click(object sender, EventArgs e)
        {
            clear_panels();
            materialsPanel.BackColor = Color.Blue;
            materialsButton.BackColor = Color.SteelBlue;
            mainTabControl.SelectedTab = mainTabControl.TabPages[3];
         
        }

        private void extraNotesButton_Click(object sender, EventArgs e)
        {
            clear_panels();
            extraNotesPanel.BackColor = Color.Blue;
            extraNotesButton.BackColor = Color.SteelBlue;
            mainTabControl.SelectedTab = mainTabControl.TabPages[4];
            
        }

        private void settingButton_Click(object sender, EventArgs e)
        {
            clear_panels();
            settingPanel.BackColor = Color.Blue;
            settingButton.BackColor = Color.SteelBlue;
            // The sender and e parameters are not used, so this method selects page 5 no matter
            // which control raised the click.
            mainTabControl.SelectedTab = mainTabControl.TabPages[5];

            
        }

        private void warningChecker() 
        { 
        }

        /// <summary>
        /// Converts an area in square feet to square metres by dividing by 10.764 and rounding to
        /// two decimals. For example, "1000" becomes 1000 / 10.764 = 92.90.
        /// </summary>
        private string SqftToSqm(string st)
        {
            // float.Parse uses the current culture, so the decimal separator depends on the user's
            // regional settings. Empty or non-numeric text throws FormatException, and null throws
            // ArgumentNullException; callers must pass valid text or catch these.
            float convert = (float)Math.Round(float.Parse(st) / 10.764, 2);
            // ToString also follows the current culture, so under the same regional settings its
            // output can be passed straight to SqmToSqft. Under a culture that uses a comma, a
            // result of 92.9 comes back as "92,9".
            return convert.ToString();
        }

        /// <summary>
        /// Converts square metres back to square feet by multiplying by 10.764, rounded to two
        /// decimals. For example, "92.9" becomes 92.9 * 10.764 = 999.98, so a round trip can drift
        /// by a few hundredths.
        /// </summary>
        private string SqmToSqft(string st)
        {
            // The product is computed in double. An input near float's maximum, multiplied by
            // 10.764, falls outside float range, so the cast gives infinity and ToString returns
            // the culture's infinity text instead of a number.
            float convert = (float)Math.Round(float.Parse(st) * 10.764, 2);
            return convert.ToString();
        }

        /// <summary>
        /// Converts feet to metres by dividing by 3.281, rounded to two decimals. For example, "10"
        /// becomes 10 / 3.281 = 3.05.
        /// </summary>
        private string FtToM(string st)
        {
            // Negative input is not rejected, so "-10" becomes -3.05. Math.Round with two digits
            // sends an exact midpoint to the even digit, though few inputs land exactly on a
            // midpoint after the division.
            float convert = (float)Math.Round(float.Parse(st) / 3.281, 2);
            return convert.ToString();
        }

        /// <summary>
        /// Converts metres to feet by multiplying by 3.281, rounded to two decimals. For example,
        /// "3.05" becomes 3.05 * 3.281 = 10.01, not exactly the 10 that was converted.
        /// </summary>
        private string MToFt(string st)
        {
            // Rounding happens in double and the result is then narrowed to float, so ToString
            // shows at most two decimals and drops trailing zeros. For example, 10.00 is shown as
            // "10".
            float convert = (float)Math.Round(float.Parse(st) * 3.281, 2);
            // Text with more than about seven significant digits already loses precision when it
            // is parsed to float, before the factor is applied. The two-decimal result is then
            // only as exact as float can hold.
            return convert.ToString();
        }

    }


}
