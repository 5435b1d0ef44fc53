/*
 * Restores the form's controls from a saved JSON settings file. AccessJsonValues reads the whole
 * file at fileToSave into one string. For each control it looks up a key by text search:
 * GetJsonValue returns single values and GetJsonArrayValues returns the per-row integer arrays.
 * Each result is converted to Checked, SelectedIndex, NumericUpDown.Value or Text. Every lookup
 * rescans the string from the start and uses the first match. A missing key or an unparsable value
 * throws, and controls set before that point stay changed. Table counts and their handlers are set
 * before the row loops, and each row's material is set before the combos that depend on it.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Windows;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.Geometry;
using System;
using System.Windows.Forms;
using System.IO;
using Newtonsoft.Json;
using Autodesk.AutoCAD.EditorInput;
using System.Runtime.Remoting.Metadata.W3cXsd2001;
using System.Security.Cryptography.X509Certificates;
using System.Drawing;
using Newtonsoft.Json.Linq;
using Autodesk.AutoCAD.Runtime;
using Font = System.Drawing.Font;

namespace Form1
{
    public partial class FormProj : System.Windows.Forms.Form
    {
        #region access data methods
        /// <summary>
        /// Sets the controls in the order of the lines below, so an exception partway leaves
        /// earlier controls updated and later ones untouched. Each key string must match the saved
        /// file exactly, including case.
        /// </summary>
        public void AccessJsonValues()
        {
            //access all the values stored in json
            #region default region

            string jsonContent = ReadJsonFile(fileToSave);
            // Checked becomes true only when the stored value is exactly "true", quoted or bare,
            // because GetJsonValue strips the quotes. "True", "1" or any other text gives false.
            wetCheckBox.Checked = (GetJsonValue(jsonContent, "wetCheckBox")) == "true" ? true : false;
            dryCheckBox.Checked = (GetJsonValue(jsonContent, "dryCheckBox")) == "true" ? true : false;
            preactionCheckBox.Checked = (GetJsonValue(jsonContent, "preactionCheckBox")) == "true" ? true : false;
            // Setting Checked raises CheckedChanged only when the value actually changes. Calling
            // the handler directly makes its work run even when the saved state equals the current
            // one.
            preactionCheckBox_CheckedChanged(preactionCheckBox, EventArgs.Empty);
            delugeCheckBox.Checked = (GetJsonValue(jsonContent, "delugeCheckBox")) == "true" ? true : false;
            newBuildingRadio.Checked = (GetJsonValue(jsonContent, "newBuildingRadio")) == "true" ? true : false;
            existingBuildingRadio.Checked = (GetJsonValue(jsonContent, "existingBuildingRadio")) == "true" ? true : false;
            // On this line and the next, the lookup key differs from the control's name. The key
            // is what the saved file must contain.
            DesigningCheckBox.Checked = (GetJsonValue(jsonContent, "DesigningRadio")) == "true" ? true : false;
            installingCheckBox.Checked = (GetJsonValue(jsonContent, "installingRadio")) == "true" ? true : false;
            singleRadio.Checked = (GetJsonValue(jsonContent, "singleRadio")) == "true" ? true : false;
            doubleRadio.Checked = (GetJsonValue(jsonContent, "doubleRadio")) == "true" ? true : false;
            nonRadio.Checked = (GetJsonValue(jsonContent, "nonRadio")) == "true" ? true : false;
            // Text boxes take the stored value as GetJsonValue returns it: surrounding quotes
            // removed, \" and \\ unescaped, and other escape sequences left as written.
            scopeAreaTextBox.Text = GetJsonValue(jsonContent, "scopeAreaTextBox");
            scopeFlangeTextBox.Text = GetJsonValue(jsonContent, "scopeFlangeTextBox");
            descriptionTextBox.Text = GetJsonValue(jsonContent, "descriptionTextBox");
            storeyTextBox.Text = GetJsonValue(jsonContent, "storeyTextBox");
            heightTextBox.Text = GetJsonValue(jsonContent, "heightTextBox");
            constructionTextBox.Text = GetJsonValue(jsonContent, "constructionTextBox");
            OccupancyTextBox.Text = GetJsonValue(jsonContent, "OccupancyTextBox");
            // Convert.ToInt32 turns the stored text into a list position, and non-numeric text
            // throws FormatException. On assignment, -1 clears the selection and any other index
            // outside the list's items throws.
            NFPA13ComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "NFPA13ComboBox"));
            NFPA13DComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "NFPA13DComboBox"));
            NFPA13RComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "NFPA13RComboBox"));
            intBuildingCodeComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "intBuildingCodeComboBox"));
            locBuildingCodeTextBox.Text = GetJsonValue(jsonContent, "locBuildingCodeTextBox");
            activeSolutionTextBox.Text = GetJsonValue(jsonContent, "activeSolutionTextBox");
            // Each hazard block below repeats one layout for three rows: an area text box, two
            // radio buttons per row, then percent, applied-combo index, result and reach. Keys
            // follow the control names.
            extraHazard2AreaIncludeno1TextBox.Text = GetJsonValue(jsonContent, "extraHazard2AreaIncludeno1TextBox");
            extraHazard2AreaIncludeno2TextBox.Text = GetJsonValue(jsonContent, "extraHazard2AreaIncludeno2TextBox");
            extraHazard2AreaIncludeno3TextBox.Text = GetJsonValue(jsonContent, "extraHazard2AreaIncludeno3TextBox");
            extraHazard2no11Radio.Checked = (GetJsonValue(jsonContent, "extraHazard2no11Radio")) == "true" ? true : false;
            extraHazard2no12Radio.Checked = (GetJsonValue(jsonContent, "extraHazard2no12Radio")) == "true" ? true : false;
            extraHazard2no21Radio.Checked = (GetJsonValue(jsonContent, "extraHazard2no21Radio")) == "true" ? true : false;
            extraHazard2no22Radio.Checked = (GetJsonValue(jsonContent, "extraHazard2no22Radio")) == "true" ? true : false;
            extraHazard2no31Radio.Checked = (GetJsonValue(jsonContent, "extraHazard2no31Radio")) == "true" ? true : false;
            extraHazard2no32Radio.Checked = (GetJsonValue(jsonContent, "extraHazard2no32Radio")) == "true" ? true : false;
            extraHazard2no1percentTextBox.Text = GetJsonValue(jsonContent, "extraHazard2no1percentTextBox");
            extraHazard2no2percentTextBox.Text = GetJsonValue(jsonContent, "extraHazard2no2percentTextBox");
            extraHazard2no3percentTextBox.Text = GetJsonValue(jsonContent, "extraHazard2no3percentTextBox");
            extraHazard2no1appiedComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "extraHazard2no1appiedComboBox"));
            extraHazard2no2appiedComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "extraHazard2no2appiedComboBox"));
            extraHazard2no3appiedComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "extraHazard2no3appiedComboBox"));
            extraHazard2no1resultTextBox.Text = GetJsonValue(jsonContent, "extraHazard2no1resultTextBox");
            extraHazard2no2resultTextBox.Text = GetJsonValue(jsonContent, "extraHazard2no2resultTextBox");
            extraHazard2no3resultTextBox.Text = GetJsonValue(jsonContent, "extraHazard2no3resultTextBox");
            extraHazard2no1reachTextBox.Text = GetJsonValue(jsonContent, "extraHazard2no1reachTextBox");
            extraHazard2no2reachTextBox.Text = GetJsonValue(jsonContent, "extraHazard2no2reachTextBox");
            extraHazard2no3reachTextBox.Text = GetJsonValue(jsonContent, "extraHazard2no3reachTextBox");
            extraHazard1AreaIncludeno1TextBox.Text = GetJsonValue(jsonContent, "extraHazard1AreaIncludeno1TextBox");
            extraHazard1AreaIncludeno2TextBox.Text = GetJsonValue(jsonContent, "extraHazard1AreaIncludeno2TextBox");
            extraHazard1AreaIncludeno3TextBox.Text = GetJsonValue(jsonContent, "extraHazard1AreaIncludeno3TextBox");
            extraHazard1no11Radio.Checked = (GetJsonValue(jsonContent, "extraHazard1no11Radio")) == "true" ? true : false;
            extraHazard1no12Radio.Checked = (GetJsonValue(jsonContent, "extraHazard1no12Radio")) == "true" ? true : false;
            extraHazard1no21Radio.Checked = (GetJsonValue(jsonContent, "extraHazard1no21Radio")) == "true" ? true : false;
            extraHazard1no22Radio.Checked = (GetJsonValue(jsonContent, "extraHazard1no22Radio")) == "true" ? true : false;
            extraHazard1no31Radio.Checked = (GetJsonValue(jsonContent, "extraHazard1no31Radio")) == "true" ? true : false;
            extraHazard1no32Radio.Checked = (GetJsonValue(jsonContent, "extraHazard1no32Radio")) == "true" ? true : false;
            extraHazard1no1percentTextBox.Text = GetJsonValue(jsonContent, "extraHazard1no1percentTextBox");
            extraHazard1no2percentTextBox.Text = GetJsonValue(jsonContent, "extraHazard1no2percentTextBox");
            extraHazard1no3percentTextBox.Text = GetJsonValue(jsonContent, "extraHazard1no3percentTextBox");
            extraHazard1no1appiedComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "extraHazard1no1appiedComboBox"));
            extraHazard1no2appiedComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "extraHazard1no2appiedComboBox"));
            extraHazard1no3appiedComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "extraHazard1no3appiedComboBox"));
            extraHazard1no1resultTextBox.Text = GetJsonValue(jsonContent, "extraHazard1no1resultTextBox");
            extraHazard1no2resultTextBox.Text = GetJsonValue(jsonContent, "extraHazard1no2resultTextBox");
            extraHazard1no3resultTextBox.Text = GetJsonValue(jsonContent, "extraHazard1no3resultTextBox");
            extraHazard1no1reachTextBox.Text = GetJsonValue(jsonContent, "extraHazard1no1reachTextBox");
            extraHazard1no2reachTextBox.Text = GetJsonValue(jsonContent, "extraHazard1no2reachTextBox");
            extraHazard1no3reachTextBox.Text = GetJsonValue(jsonContent, "extraHazard1no3reachTextBox");
            ordinaryHazard1AreaIncludeno1TextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard1AreaIncludeno1TextBox");
            ordinaryHazard1AreaIncludeno2TextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard1AreaIncludeno2TextBox");
            ordinaryHazard1AreaIncludeno3TextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard1AreaIncludeno3TextBox");
            ordinaryHazard1no11Radio.Checked = (GetJsonValue(jsonContent, "ordinaryHazard1no11Radio")) == "true" ? true : false;
            ordinaryHazard1no12Radio.Checked = (GetJsonValue(jsonContent, "ordinaryHazard1no12Radio")) == "true" ? true : false;
            ordinaryHazard1no21Radio.Checked = (GetJsonValue(jsonContent, "ordinaryHazard1no21Radio")) == "true" ? true : false;
            ordinaryHazard1no22Radio.Checked = (GetJsonValue(jsonContent, "ordinaryHazard1no22Radio")) == "true" ? true : false;
            ordinaryHazard1no31Radio.Checked = (GetJsonValue(jsonContent, "ordinaryHazard1no31Radio")) == "true" ? true : false;
            ordinaryHazard1no32Radio.Checked = (GetJsonValue(jsonContent, "ordinaryHazard1no32Radio")) == "true" ? true : false;
            ordinaryHazard1no1percentTextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard1no1percentTextBox");
            ordinaryHazard1no2percentTextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard1no2percentTextBox");
            ordinaryHazard1no3percentTextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard1no3percentTextBox");
            ordinaryHazard1no1appiedComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "ordinaryHazard1no1appiedComboBox"));
            ordinaryHazard1no2appiedComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "ordinaryHazard1no2appiedComboBox"));
            ordinaryHazard1no3appiedComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "ordinaryHazard1no3appiedComboBox"));
            ordinaryHazard1no1resultTextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard1no1resultTextBox");
            ordinaryHazard1no2resultTextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard1no2resultTextBox");
            ordinaryHazard1no3resultTextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard1no3resultTextBox");
            ordinaryHazard1no1reachTextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard1no1reachTextBox");
            ordinaryHazard1no2reachTextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard1no2reachTextBox");
            ordinaryHazard1no3reachTextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard1no3reachTextBox");
            ordinaryHazard2AreaIncludeno1TextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard2AreaIncludeno1TextBox");
            ordinaryHazard2AreaIncludeno2TextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard2AreaIncludeno2TextBox");
            ordinaryHazard2AreaIncludeno3TextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard2AreaIncludeno3TextBox");
            ordinaryHazard2no11Radio.Checked = (GetJsonValue(jsonContent, "ordinaryHazard2no11Radio")) == "true" ? true : false;
            ordinaryHazard2no12Radio.Checked = (GetJsonValue(jsonContent, "ordinaryHazard2no12Radio")) == "true" ? true : false;
            ordinaryHazard2no21Radio.Checked = (GetJsonValue(jsonContent, "ordinaryHazard2no21Radio")) == "true" ? true : false;
            ordinaryHazard2no22Radio.Checked = (GetJsonValue(jsonContent, "ordinaryHazard2no22Radio")) == "true" ? true : false;
            ordinaryHazard2no31Radio.Checked = (GetJsonValue(jsonContent, "ordinaryHazard2no31Radio")) == "true" ? true : false;
            ordinaryHazard2no32Radio.Checked = (GetJsonValue(jsonContent, "ordinaryHazard2no32Radio")) == "true" ? true : false;
            ordinaryHazard2no1percentTextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard2no1percentTextBox");
            ordinaryHazard2no2percentTextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard2no2percentTextBox");
            ordinaryHazard2no3percentTextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard2no3percentTextBox");
            ordinaryHazard2no1appiedComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "ordinaryHazard2no1appiedComboBox"));
            ordinaryHazard2no2appiedComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "ordinaryHazard2no2appiedComboBox"));
            ordinaryHazard2no3appiedComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "ordinaryHazard2no3appiedComboBox"));
            ordinaryHazard2no1resultTextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard2no1resultTextBox");
            ordinaryHazard2no2resultTextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard2no2resultTextBox");
            ordinaryHazard2no3resultTextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard2no3resultTextBox");
            ordinaryHazard2no1reachTextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard2no1reachTextBox");
            ordinaryHazard2no2reachTextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard2no2reachTextBox");
            ordinaryHazard2no3reachTextBox.Text = GetJsonValue(jsonContent, "ordinaryHazard2no3reachTextBox");
            lightHazardAreaIncludeno1TextBox.Text = GetJsonValue(jsonContent, "lightHazardAreaIncludeno1TextBox");
            lightHazardAreaIncludeno2TextBox.Text = GetJsonValue(jsonContent, "lightHazardAreaIncludeno2TextBox");
            lightHazardAreaIncludeno3TextBox.Text = GetJsonValue(jsonContent, "lightHazardAreaIncludeno3TextBox");
            lightHazardno11Radio.Checked = (GetJsonValue(jsonContent, "lightHazardno11Radio")) == "true" ? true : false;
            lightHazardno12Radio.Checked = (GetJsonValue(jsonContent, "lightHazardno12Radio")) == "true" ? true : false;
            lightHazardno21Radio.Checked = (GetJsonValue(jsonContent, "lightHazardno21Radio")) == "true" ? true : false;
            lightHazardno22Radio.Checked = (GetJsonValue(jsonContent, "lightHazardno22Radio")) == "true" ? true : false;
            lightHazardno31Radio.Checked = (GetJsonValue(jsonContent, "lightHazardno31Radio")) == "true" ? true : false;
            lightHazardno32Radio.Checked = (GetJsonValue(jsonContent, "lightHazardno32Radio")) == "true" ? true : false;
            lightHazardno1percentTextBox.Text = GetJsonValue(jsonContent, "lightHazardno1percentTextBox");
            lightHazardno2percentTextBox.Text = GetJsonValue(jsonContent, "lightHazardno2percentTextBox");
            lightHazardno3percentTextBox.Text = GetJsonValue(jsonContent, "lightHazardno3percentTextBox");
            lightHazardno1appiedComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "lightHazardno1appiedComboBox"));
            lightHazardno2appiedComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "lightHazardno2appiedComboBox"));
            lightHazardno3appiedComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "lightHazardno3appiedComboBox"));
            lightHazardno1resultTextBox.Text = GetJsonValue(jsonContent, "lightHazardno1resultTextBox");
            lightHazardno2resultTextBox.Text = GetJsonValue(jsonContent, "lightHazardno2resultTextBox");
            lightHazardno3resultTextBox.Text = GetJsonValue(jsonContent, "lightHazardno3resultTextBox");
            lightHazardno1reachTextBox.Text = GetJsonValue(jsonContent, "lightHazardno1reachTextBox");
            lightHazardno2reachTextBox.Text = GetJsonValue(jsonContent, "lightHazardno2reachTextBox");
            lightHazardno3reachTextBox.Text = GetJsonValue(jsonContent, "lightHazardno3reachTextBox");
            residentialAreaIncludeno1TextBox.Text = GetJsonValue(jsonContent, "residentialAreaIncludeno1TextBox");
            residentialAreaIncludeno2TextBox.Text = GetJsonValue(jsonContent, "residentialAreaIncludeno2TextBox");
            residentialAreaIncludeno3TextBox.Text = GetJsonValue(jsonContent, "residentialAreaIncludeno3TextBox");
            residentialno1reachTextBox.Text = GetJsonValue(jsonContent, "residentialno1reachTextBox");
            residentialno2reachTextBox.Text = GetJsonValue(jsonContent, "residentialno2reachTextBox");
            residentialno3reachTextBox.Text = GetJsonValue(jsonContent, "residentialno3reachTextBox");
            // The standpipe settings use the same conversions as above: combo indexes through
            // Convert.ToInt32, and the text boxes as stored.
            standpipeNFPA13ComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "standpipeNFPA13ComboBox"));
            standpipeintBuildingCodeComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "standpipeintBuildingCodeComboBox"));
            standpipelocBuildingCodeTextBox.Text = GetJsonValue(jsonContent, "standpipelocBuildingCodeTextBox");
            standpipeactiveSolutionTextBox.Text = GetJsonValue(jsonContent, "standpipeactiveSolutionTextBox");
            standpipeBuildingHeightTextBox.Text = GetJsonValue(jsonContent, "standpipeBuildingHeightTextBox");
            standpipeTotslBuildingAreaTextBox.Text = GetJsonValue(jsonContent, "standpipeTotslBuildingAreaTextBox");
            standpipeClassno1ComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "standpipeClassno1ComboBox"));
            standpipeTypeno1ComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "standpipeTypeno1ComboBox"));
            staticTextBox.Text = GetJsonValue(jsonContent, "staticTextBox");
            residual11TextBox.Text = GetJsonValue(jsonContent, "residual11TextBox");
            residual12TextBox.Text = GetJsonValue(jsonContent, "residual12TextBox");
            residual21TextBox.Text = GetJsonValue(jsonContent, "residual21TextBox");
            residual22TextBox.Text = GetJsonValue(jsonContent, "residual22TextBox");

            // A date box is overwritten only when its stored value is non-empty; otherwise it
            // keeps the text it already shows. The colour turns black when the stored value is not
            // the placeholder word. For example, stored "12" gives "12" in black, while stored
            // "Day" sets the text to "Day" and leaves the colour as it was.
            if ((GetJsonValue(jsonContent, "dateDayTextBox")) != "") { dateDayTextBox.Text = GetJsonValue(jsonContent, "dateDayTextBox"); }
            if ((GetJsonValue(jsonContent, "dateDayTextBox")) != "Day") { dateDayTextBox.ForeColor = System.Drawing.Color.Black; }
            if ((GetJsonValue(jsonContent, "dateMonthTextBox")) != "") { dateMonthTextBox.Text = GetJsonValue(jsonContent, "dateMonthTextBox"); }
            if ((GetJsonValue(jsonContent, "dateMonthTextBox")) != "Month") { dateMonthTextBox.ForeColor = System.Drawing.Color.Black; }
            if ((GetJsonValue(jsonContent, "dateYearTextBox")) != "") { dateYearTextBox.Text = GetJsonValue(jsonContent, "dateYearTextBox"); }
            if ((GetJsonValue(jsonContent, "dateYearTextBox")) != "Year") { dateYearTextBox.ForeColor = System.Drawing.Color.Black; }
            // Street, city and state follow the same rule, with "Street", "City" and "State" as
            // the placeholder words. Their three colour checks come after the three text
            // assignments. Each condition calls GetJsonValue again, so each key here is searched
            // more than once.
            if ((GetJsonValue(jsonContent, "streetLocationTextBox")) != "") { streetLocationTextBox.Text = GetJsonValue(jsonContent, "streetLocationTextBox"); }
            if ((GetJsonValue(jsonContent, "cityLocationTextBox")) != "") { cityLocationTextBox.Text = GetJsonValue(jsonContent, "cityLocationTextBox"); }
            if ((GetJsonValue(jsonContent, "stateLocationTextBox")) != "") { stateLocationTextBox.Text = GetJsonValue(jsonContent, "stateLocationTextBox"); }
            if ((GetJsonValue(jsonContent, "streetLocationTextBox")) != "Street") { streetLocationTextBox.ForeColor = System.Drawing.Color.Black; }
            if ((GetJsonValue(jsonContent, "cityLocationTextBox")) != "City") { cityLocationTextBox.ForeColor = System.Drawing.Color.Black; }
            if ((GetJsonValue(jsonContent, "stateLocationTextBox")) != "State") { stateLocationTextBox.ForeColor = System.Drawing.Color.Black; }

            // The pump, notes, extra-option and font settings use the same bool, text and index
            // conversions as the blocks above.
            electricalCheckBox.Checked = (GetJsonValue(jsonContent, "electricalCheckBox")) == "true" ? true : false;
            dieselCheckBox.Checked = (GetJsonValue(jsonContent, "dieselCheckBox")) == "true" ? true : false;
            jockeyCheckBox.Checked = (GetJsonValue(jsonContent, "jockeyCheckBox")) == "true" ? true : false;
            mainpump1TextBox.Text = GetJsonValue(jsonContent, "mainpump1TextBox");
            mainpump2TextBox.Text = GetJsonValue(jsonContent, "mainpump2TextBox");
            jockeypump1TextBox.Text = GetJsonValue(jsonContent, "jockeypump1TextBox");
            jockeypump2TextBox.Text = GetJsonValue(jsonContent, "jockeypump2TextBox");
            notes1TextBox.Text = GetJsonValue(jsonContent, "notes1TextBox");
            extra1CheckBox.Checked = (GetJsonValue(jsonContent, "extra1CheckBox")) == "true" ? true : false;
            extra2CheckBox.Checked = (GetJsonValue(jsonContent, "extra2CheckBox")) == "true" ? true : false;
            extra3CheckBox.Checked = (GetJsonValue(jsonContent, "extra3CheckBox")) == "true" ? true : false;
            extra4CheckBox.Checked = (GetJsonValue(jsonContent, "extra4CheckBox")) == "true" ? true : false;
            extra5CheckBox.Checked = (GetJsonValue(jsonContent, "extra5CheckBox")) == "true" ? true : false;
            extra6CheckBox.Checked = (GetJsonValue(jsonContent, "extra6CheckBox")) == "true" ? true : false;
            extra7CheckBox.Checked = (GetJsonValue(jsonContent, "extra7CheckBox")) == "true" ? true : false;
            extra8CheckBox.Checked = (GetJsonValue(jsonContent, "extra8CheckBox")) == "true" ? true : false;
            extaNotesTextBox.Text = GetJsonValue(jsonContent, "extaNotesTextBox");
            fontstyleComboBox.SelectedIndex = Convert.ToInt32(GetJsonValue(jsonContent, "fontstyleComboBox"));
            fontheight1TextBox.Text = GetJsonValue(jsonContent, "fontheight1TextBox");
            fontheight2TextBox.Text = GetJsonValue(jsonContent, "fontheight2TextBox");
            fontheight3TextBox.Text = GetJsonValue(jsonContent, "fontheight3TextBox");
            fontheight4TextBox.Text = GetJsonValue(jsonContent, "fontheight4TextBox");

            // These four counts set how many rows the loops below restore. Convert.ToDecimal
            // parses with the current culture. A value outside the control's Minimum to Maximum
            // range makes the Value setter throw ArgumentOutOfRangeException.
            systemPipingTableNumeric.Value = Convert.ToDecimal(GetJsonValue(jsonContent, "systemPipingTableNumeric"));
            systemFittingTableNumeric.Value = Convert.ToDecimal(GetJsonValue(jsonContent, "systemFittingTableNumeric"));
            standpipePipingTableNumeric.Value = Convert.ToDecimal(GetJsonValue(jsonContent, "standpipePipingTableNumeric"));
            standpipeFittingTableNumeric.Value = Convert.ToDecimal(GetJsonValue(jsonContent, "standpipeFittingTableNumeric"));
            // Math.Max raises a negative stored number to 0 before assignment: "-2" becomes 0 and
            // "5" stays 5.
            numericUpDown1.Value = Math.Max(Convert.ToDecimal(GetJsonValue(jsonContent, "numericUpDown1")), 0);
            numericUpDown2.Value = Math.Max(Convert.ToDecimal(GetJsonValue(jsonContent, "numericUpDown2")), 0);
            numericUpDown3.Value = Math.Max(Convert.ToDecimal(GetJsonValue(jsonContent, "numericUpDown3")), 0);
            numericUpDown4.Value = Math.Max(Convert.ToDecimal(GetJsonValue(jsonContent, "numericUpDown4")), 0);
            numericUpDown5.Value = Math.Max(Convert.ToDecimal(GetJsonValue(jsonContent, "numericUpDown5")), 0);
            numericUpDown6.Value = Math.Max(Convert.ToDecimal(GetJsonValue(jsonContent, "numericUpDown6")), 0);
            numericUpDown7.Value = Math.Max(Convert.ToDecimal(GetJsonValue(jsonContent, "numericUpDown7")), 0);

            // ValueChanged fires only on a real change, so the handlers for the first six spinners
            // are called directly once all spinner values are in place, before any row data is
            // read.
            numericUpDown1_ValueChanged(numericUpDown1, EventArgs.Empty); numericUpDown2_ValueChanged(numericUpDown2, EventArgs.Empty);
            numericUpDown3_ValueChanged(numericUpDown3, EventArgs.Empty); numericUpDown4_ValueChanged(numericUpDown4, EventArgs.Empty);
            numericUpDown5_ValueChanged(numericUpDown5, EventArgs.Empty); numericUpDown6_ValueChanged(numericUpDown6, EventArgs.Empty);
            // Rows are numbered from 1, so index 0 of both the control arrays and each stored
            // array is skipped. A stored array needs at least count + 1 entries, or the [i] lookup
            // throws IndexOutOfRangeException. For example, a count of 2 with stored [0, 1, 3]
            // gives rows 1 and 2 the values 1 and 3.
            for (int i = 1; i <= systemPipingTableNumeric.Value; i++)
            {
                // GetJsonArrayValues re-reads and re-parses the whole array on every call, once
                // per field per row. Material is restored first because the checks below read its
                // SelectedIndex back.
                materialComboxSystemPiping[i].SelectedIndex = GetJsonArrayValues(jsonContent, "materialComboxSystemPipingSelected")[i];
                // The type index is restored only when the material index just set is neither 2
                // nor 4. For those two materials the type combo keeps its current selection and
                // the stored type value is ignored.
                if (materialComboxSystemPiping[i].SelectedIndex != 2 && materialComboxSystemPiping[i].SelectedIndex != 4)
                {
                    typeCombosSystemPiping[i].SelectedIndex = GetJsonArrayValues(jsonContent, "typeCombosSystemPipingSelected")[i];
                }
                startSizeCombosSystemPiping[i].SelectedIndex = GetJsonArrayValues(jsonContent, "startSizeCombosSystemPipingSelected")[i];
                endSizeCombosSystemPiping[i].SelectedIndex = GetJsonArrayValues(jsonContent, "endSizeCombosSystemPipingSelected")[i];
                // Schedule and tech indexes are restored only for material index 0. For example, a
                // row with stored material 3 gets its type and both sizes, but not these two.
                if (materialComboxSystemPiping[i].SelectedIndex == 0)
                {
                    schCombosSystemPiping[i].SelectedIndex = GetJsonArrayValues(jsonContent, "schCombosSystemPipingSelected")[i];
                    techCombosSystemPiping[i].SelectedIndex = GetJsonArrayValues(jsonContent, "techCombosSystemPipingSelected")[i];
                }
            }

            // Fitting rows use the same 1-based scheme with their own count. Only material index 6
            // skips the type combo, and fittings have no schedule or tech combos to restore.
            for (int j = 1; j <= systemFittingTableNumeric.Value; j++)
            {
                materialComboxSystemFitting[j].SelectedIndex = GetJsonArrayValues(jsonContent, "materialComboxSystemFittingSelected")[j];
                if (materialComboxSystemFitting[j].SelectedIndex != 6)
                {
                    typeCombosSystemFitting[j].SelectedIndex = GetJsonArrayValues(jsonContent, "typeCombosSystemFittingSelected")[j];
                }
                startSizeCombosSystemFitting[j].SelectedIndex = GetJsonArrayValues(jsonContent, "startSizeCombosSystemFittingSelected")[j];
                endSizeCombosSystemFitting[j].SelectedIndex = GetJsonArrayValues(jsonContent, "endSizeCombosSystemFittingSelected")[j];
            }

            // Standpipe piping rows follow the system piping rules: the type is skipped for
            // material 2 or 4, and schedule and tech are read only for material 0.
            for (int k = 1; k <= standpipePipingTableNumeric.Value; k++)
            {
                materialComboxStandpipePiping[k].SelectedIndex = GetJsonArrayValues(jsonContent, "materialComboxStandpipePipingSelected")[k];
                if (materialComboxStandpipePiping[k].SelectedIndex != 2 && materialComboxStandpipePiping[k].SelectedIndex != 4)
                {
                    typeCombosStandpipePiping[k].SelectedIndex = GetJsonArrayValues(jsonContent, "typeCombosStandpipePipingSelected")[k];
                }
                startSizeCombosStandpipePiping[k].SelectedIndex = GetJsonArrayValues(jsonContent, "startSizeCombosStandpipePipingSelected")[k];
                endSizeCombosStandpipePiping[k].SelectedIndex = GetJsonArrayValues(jsonContent, "endSizeCombosStandpipePipingSelected")[k];
                if (materialComboxStandpipePiping[k].SelectedIndex == 0)
                {
                    schCombosStandpipePiping[k].SelectedIndex = GetJsonArrayValues(jsonContent, "schCombosStandpipePipingSelected")[k];
                    techCombosStandpipePiping[k].SelectedIndex = GetJsonArrayValues(jsonContent, "techCombosStandpipePipingSelected")[k];
                }
            }

            // Standpipe fitting rows follow the system fitting rules, with material 6 skipping the
            // type combo.
            for (int l = 1; l <= standpipeFittingTableNumeric.Value; l++)
            {
                materialComboxStandpipeFitting[l].SelectedIndex = GetJsonArrayValues(jsonContent, "materialComboxStandpipeFittingSelected")[l];
                if (materialComboxStandpipeFitting[l].SelectedIndex != 6)
                {
                    typeCombosStandpipeFitting[l].SelectedIndex = GetJsonArrayValues(jsonContent, "typeCombosStandpipeFittingSelected")[l];
                }
                startSizeCombosStandpipeFitting[l].SelectedIndex = GetJsonArrayValues(jsonContent, "startSizeCombosStandpipeFittingSelected")[l];
                endSizeCombosStandpipeFitting[l].SelectedIndex = GetJsonArrayValues(jsonContent, "endSizeCombosStandpipeFittingSelected")[l];
            }
            #endregion
        }
        /// <summary>
        /// Returns the file's whole content as one string. StreamReader takes the encoding from a
        /// byte order mark if there is one and otherwise reads UTF-8. The using block closes the
        /// file before the string is returned, and a missing file throws FileNotFoundException to
        /// the caller.
        /// </summary>
        static string ReadJsonFile(string filePath)
        {
            using (StreamReader reader = new StreamReader(filePath))
            {
                return reader.ReadToEnd();
            }
        }
        /// <summary>
        /// Pulls one value out of the JSON text by string search, not by parsing. The search
        /// pattern includes the key's opening quote and a colon directly after its closing quote.
        /// So "no1reachTextBox" cannot match inside "residentialno1reachTextBox", but a space
        /// before the colon in the file means the key is not found. Only the first occurrence
        /// counts. Quoted values come back unquoted and unescaped; bare values such as true or 2
        /// come back as their literal text.
        /// </summary>
        static string GetJsonValue(string jsonString, string key)
        {
            // Find the start index of the key in the JSON string
            int startIndex = jsonString.IndexOf($"\"{key}\":", StringComparison.Ordinal);
            // A missing key throws instead of returning a default. A saved file lacking any key
            // that AccessJsonValues reads therefore stops the restore at that key.
            if (startIndex == -1)
            {
                throw new InvalidOperationException($"Key '{key}' not found in JSON.");
            }

            // Move forward to find the colon and then the start of the value
            int colonIndex = jsonString.IndexOf(':', startIndex) + 1;
            // A quoted value runs from just after the colon to its closing quote; a backslash
            // escapes the character after it, as UpdateJson writes a quote or backslash. Any other
            // value runs up to the next comma, closing brace or closing bracket. For example, in
            // "storeyTextBox": "3", the raw value is "3" with its quotes.
            int valueStart = colonIndex;
            while (valueStart < jsonString.Length && char.IsWhiteSpace(jsonString[valueStart])) valueStart++;
            // From here valueStart marks the end of the raw value, not its start: it ends one past
            // the closing quote or at the delimiter. The Substring below always starts at
            // colonIndex, so leading spaces and the quotes are removed afterwards.
            if (valueStart < jsonString.Length && jsonString[valueStart] == '"')
            {
                // The scan starts after the opening quote. A backslash moves it two characters, so
                // an escaped quote such as \" does not end the value. If the text runs out before
                // a closing quote, the end becomes -1 on the next line.
                int closingQuote = valueStart + 1;
                while (closingQuote < jsonString.Length && jsonString[closingQuote] != '"') closingQuote += jsonString[closingQuote] == '\\' ? 2 : 1;
                valueStart = closingQuote >= jsonString.Length ? -1 : closingQuote + 1;
            }
            else
            {
                // A bare value ends at the first comma, closing brace or closing bracket after the
                // colon. For example, in "NFPA13ComboBox": 2, the raw text is " 2", which is
                // trimmed to "2" below. A last entry that ends at } is cut the same way.
                valueStart = jsonString.IndexOfAny(new char[] { ',', '}', ']' }, colonIndex);
            }
            // This is reached only when the value has no end, which means the text was cut off
            // after the key.
            if (valueStart == -1)
            {
                throw new InvalidOperationException($"Value for key '{key}' not found or invalid JSON.");
            }

            // Extract the value substring and trim any whitespace/quotes as needed
            string value = jsonString.Substring(colonIndex, valueStart - colonIndex).Trim();
            // Quotes are removed only when the trimmed text has one at both ends. The regex then
            // replaces each backslash-quote or backslash-backslash pair with its second character,
            // so a \"b\" becomes a "b" and C:\\x becomes C:\x. Other escapes such as \n stay as
            // two characters.
            if (value.StartsWith("\"") && value.EndsWith("\""))
            {
                value = System.Text.RegularExpressions.Regex.Replace(value.Substring(1, value.Length - 2), @"\\([\\""])", "$1");
            }

            return value;
        }
        /// <summary>
        /// Reads an array of integers stored under a key; here these are the per-row combo indexes.
        /// The key is found with the same quoted-key-and-colon pattern as in GetJsonValue. The
        /// method then takes the text from the first [ after the key to the first ] after that, so
        /// it expects a flat array of numbers.
        /// </summary>
        static int[] GetJsonArrayValues(string jsonString, string key)
        {
            int startIndex = jsonString.IndexOf($"\"{key}\":", StringComparison.Ordinal);
            // As in GetJsonValue, a missing key throws InvalidOperationException instead of
            // returning an empty array.
            if (startIndex == -1)
            {
                throw new InvalidOperationException($"Key '{key}' not found in JSON.");
            }

            // Find the start and end of the array after the key
            int arrayStart = jsonString.IndexOf('[', startIndex);
            // arrayEnd is -1 when no closing bracket follows, which is reported as an invalid
            // array.
            int arrayEnd = jsonString.IndexOf(']', arrayStart);
            if (arrayEnd == -1)
            {
                throw new InvalidOperationException($"Array value for key '{key}' not found or invalid JSON.");
            }

            // The Substring keeps both brackets; they are cut off once the spaces are gone.
            string arrayString = jsonString.Substring(arrayStart, arrayEnd - arrayStart + 1);

            // Clean up the array string and split it into individual values
            arrayString = arrayString.Replace(" ", ""); // Remove spaces
            // For example, [0, 1, 3] becomes [0,1,3], then 0,1,3, which splits into "0", "1" and
            // "3". Only spaces are removed here, but int.Parse accepts surrounding tabs and line
            // breaks, so an array written over several lines still parses.
            string[] valueStrings = arrayString.Substring(1, arrayString.Length - 2).Split(',');

            // Convert each string value into an int
            int[] values = new int[valueStrings.Length];
            // Each entry must be a whole number within int range. -1 is accepted, and assigning it
            // to SelectedIndex clears that combo. Decimals or quoted numbers throw
            // FormatException, and numbers too large for int throw OverflowException.
            for (int i = 0; i < valueStrings.Length; i++)
            {
                values[i] = int.Parse(valueStrings[i]);
            }

            // The result keeps the file's order, so index 0 is the first stored number.
            // AccessJsonValues reads these arrays from index 1 onward.
            return values;
        }
        #endregion
    }
}
