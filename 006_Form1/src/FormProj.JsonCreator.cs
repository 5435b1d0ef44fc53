/*
 * Defines a flat record of the form's settings with no logic in it. It is nested inside the
 * partial FormProj class, so code outside that class names it FormProj.JSONcreator. Its members
 * are grouped by tab, going by the comments beside them: general data, five hazard tabs that share
 * one layout, a residential tab, standpipe, water supply, warranty, scope, pump data, notes,
 * settings and piping tables. Every member is a public auto-property, so a caller fills an
 * instance one field at a time and another reads it back. Nothing here computes, validates or
 * cross-checks any value.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Colors;
using System.Windows.Forms;
using System;
using System.Media;
using Autodesk.AutoCAD.GraphicsInterface;

namespace Form1
{
    public partial class FormProj : Form
    {
        /// <summary>
        /// Only the implicit parameterless constructor exists, so a new instance starts with type
        /// defaults: false for bools, null for strings and arrays, 0 for ints and decimals, and the
        /// empty Color. Any reader must cope with those values when a property was never assigned.
        /// </summary>
        public class JSONcreator
        {
            //General tab -Systems
            public bool wetCheckBox { get; set; }
            /// <summary>
            /// Each system flag, like wetCheckBox above, is an independent bool, so any combination
            /// can be stored, including none or all four.
            /// </summary>
            public bool dryCheckBox { get; set; }
            public bool preactionCheckBox { get; set; }
            public bool delugeCheckBox { get; set; }


            //General tab -Status
            public bool newBuildingRadio { get; set; }
            /// <summary>
            /// The two status choices are separate bools, and nothing here keeps exactly one of
            /// them true, so an object filled by hand may have both or neither set.
            /// </summary>
            public bool existingBuildingRadio { get; set; }


            //General tab -Responsibility
            public bool DesigningRadio { get; set; }
            /// <summary>
            /// This pair has the same two-bool layout as the status pair, with no exclusivity
            /// enforced.
            /// </summary>
            public bool installingRadio { get; set; }


            //General tab -Service
            public bool singleRadio { get; set; }
            /// <summary>
            /// The service choice is three separate bools; which of them is true depends only on
            /// whoever fills the object.
            /// </summary>
            public bool doubleRadio { get; set; }
            public bool nonRadio { get; set; }


            //General tab
            public string scopeAreaTextBox { get; set; }
            /// <summary>
            /// Text-box members stay raw strings and nothing is parsed, so a consumer must convert
            /// them and handle null or empty text itself.
            /// </summary>
            public string scopeFlangeTextBox { get; set; }
            public string descriptionTextBox { get; set; }
            public string storeyTextBox { get; set; }
            public string heightTextBox { get; set; }
            public string constructionTextBox { get; set; }
            public string OccupancyTextBox { get; set; }
            public string buildingCodeTextBox { get; set; }
            /// <summary>
            /// Combo-box members are plain ints whose meaning and range this class does not fix,
            /// and an unset one reads 0, exactly like an explicit 0.
            /// </summary>
            public int NFPA13ComboBox { get; set; }
            public int NFPA13DComboBox { get; set; }
            public int NFPA13RComboBox { get; set; }
            public int intBuildingCodeComboBox { get; set; }
            public string locBuildingCodeTextBox { get; set; }
            public string activeSolutionTextBox { get; set; }


            //System-EH2 Tab -Hazard based design areas
            public string extraHazard2AreaIncludeno1TextBox { get; set; }
            /// <summary>
            /// Each hazard block has three numbered rows, and each row has an area string, two
            /// density radios, a percent string, an int selection, a result string and a reach
            /// string. Adding a fourth row therefore means seven new members per block.
            /// </summary>
            public string extraHazard2AreaIncludeno2TextBox { get; set; }
            public string extraHazard2AreaIncludeno3TextBox { get; set; }


            //System-EH2 Tab -Type of density
            public bool extraHazard2no11Radio { get; set; }
            /// <summary>
            /// Radios come in pairs per row, and the two bools of a pair are not linked to each
            /// other.
            /// </summary>
            public bool extraHazard2no12Radio { get; set; }


            //System-EH2 Tab -Type of density
            public bool extraHazard2no21Radio { get; set; }
            public bool extraHazard2no22Radio { get; set; }


            //System-EH2 Tab -Type of density
            public bool extraHazard2no31Radio { get; set; }
            public bool extraHazard2no32Radio { get; set; }


            //System-EH2 Tab -Type of density
            public string extraHazard2no1percentTextBox { get; set; }
            /// <summary>
            /// Percent values are kept as text and never converted here, so "" and null both reach
            /// the reader unchanged.
            /// </summary>
            public string extraHazard2no2percentTextBox { get; set; }
            public string extraHazard2no3percentTextBox { get; set; }


            //System-EH2 Tab -Type of density
            public int extraHazard2no1appiedComboBox { get; set; }
            /// <summary>
            /// The per-row int selections read 0 until they are set.
            /// </summary>
            public int extraHazard2no2appiedComboBox { get; set; }
            public int extraHazard2no3appiedComboBox { get; set; }


            //Calculate hydrualic area
            public string extraHazard2no1resultTextBox { get; set; }
            /// <summary>
            /// Result and reach strings are stored as given. Nothing here recomputes them from the
            /// area, percent or selection members of the same row, so they can disagree with those
            /// members if only some are updated.
            /// </summary>
            public string extraHazard2no2resultTextBox { get; set; }
            public string extraHazard2no3resultTextBox { get; set; }


            //Calculate hydrualic area
            public string extraHazard2no1reachTextBox { get; set; }
            public string extraHazard2no2reachTextBox { get; set; }
            public string extraHazard2no3reachTextBox { get; set; }



            //System-EH1 Tab -Hazard based design areas
            public string extraHazard1AreaIncludeno1TextBox { get; set; }
            /// <summary>
            /// This block has the same layout as the extra hazard 2 block with only the prefix
            /// changed, so a change to one layout usually has to be made in every hazard block.
            /// </summary>
            public string extraHazard1AreaIncludeno2TextBox { get; set; }
            public string extraHazard1AreaIncludeno3TextBox { get; set; }


            //System-EH1 Tab -Type of density
            public bool extraHazard1no11Radio { get; set; }
            /// <summary>
            /// Like the other hazard blocks, row 1's radio pair has no exclusivity enforced.
            /// </summary>
            public bool extraHazard1no12Radio { get; set; }


            //System-EH1 Tab -Type of density
            public bool extraHazard1no21Radio { get; set; }
            public bool extraHazard1no22Radio { get; set; }


            //System-EH1 Tab -Type of density
            public bool extraHazard1no31Radio { get; set; }
            public bool extraHazard1no32Radio { get; set; }


            //System-EH1 Tab -Type of density
            public string extraHazard1no1percentTextBox { get; set; }
            public string extraHazard1no2percentTextBox { get; set; }
            public string extraHazard1no3percentTextBox { get; set; }


            //System-EH1 Tab -Type of density
            public int extraHazard1no1appiedComboBox { get; set; }
            public int extraHazard1no2appiedComboBox { get; set; }
            public int extraHazard1no3appiedComboBox { get; set; }


            //Calculate hydrualic area
            public string extraHazard1no1resultTextBox { get; set; }
            /// <summary>
            /// Results stay strings, independent of this block's inputs.
            /// </summary>
            public string extraHazard1no2resultTextBox { get; set; }
            public string extraHazard1no3resultTextBox { get; set; }


            //Calculate hydrualic area
            public string extraHazard1no1reachTextBox { get; set; }
            public string extraHazard1no2reachTextBox { get; set; }
            public string extraHazard1no3reachTextBox { get; set; }



            //System-OH1 Tab -Hazard based design areas
            public string ordinaryHazard1AreaIncludeno1TextBox { get; set; }
            /// <summary>
            /// The ordinary hazard 1 block repeats the shared hazard layout.
            /// </summary>
            public string ordinaryHazard1AreaIncludeno2TextBox { get; set; }
            public string ordinaryHazard1AreaIncludeno3TextBox { get; set; }


            //System-OH1 Tab -Type of density
            public bool ordinaryHazard1no11Radio { get; set; }
            public bool ordinaryHazard1no12Radio { get; set; }


            //System-OH1 Tab -Type of density
            public bool ordinaryHazard1no21Radio { get; set; }
            public bool ordinaryHazard1no22Radio { get; set; }


            //System-OH1 Tab -Type of density
            public bool ordinaryHazard1no31Radio { get; set; }
            public bool ordinaryHazard1no32Radio { get; set; }


            //System-OH1 Tab -Type of density
            public string ordinaryHazard1no1percentTextBox { get; set; }
            public string ordinaryHazard1no2percentTextBox { get; set; }
            public string ordinaryHazard1no3percentTextBox { get; set; }


            //System-OH1 Tab -Type of density
            public int ordinaryHazard1no1appiedComboBox { get; set; }
            public int ordinaryHazard1no2appiedComboBox { get; set; }
            public int ordinaryHazard1no3appiedComboBox { get; set; }


            //Calculate hydrualic area
            public string ordinaryHazard1no1resultTextBox { get; set; }
            /// <summary>
            /// Ordinary hazard 1 results are stored text, not derived values.
            /// </summary>
            public string ordinaryHazard1no2resultTextBox { get; set; }
            public string ordinaryHazard1no3resultTextBox { get; set; }


            //Calculate hydrualic area
            public string ordinaryHazard1no1reachTextBox { get; set; }
            public string ordinaryHazard1no2reachTextBox { get; set; }
            public string ordinaryHazard1no3reachTextBox { get; set; }



            //System-OH2 Tab -Hazard based design areas
            public string ordinaryHazard2AreaIncludeno1TextBox { get; set; }
            /// <summary>
            /// The ordinary hazard 2 block repeats the shared hazard layout.
            /// </summary>
            public string ordinaryHazard2AreaIncludeno2TextBox { get; set; }
            public string ordinaryHazard2AreaIncludeno3TextBox { get; set; }


            //System-OH2 Tab -Type of density
            public bool ordinaryHazard2no11Radio { get; set; }
            public bool ordinaryHazard2no12Radio { get; set; }


            //System-OH2 Tab -Type of density
            public bool ordinaryHazard2no21Radio { get; set; }
            public bool ordinaryHazard2no22Radio { get; set; }


            //System-OH2 Tab -Type of density
            public bool ordinaryHazard2no31Radio { get; set; }
            public bool ordinaryHazard2no32Radio { get; set; }


            //System-OH2 Tab -Type of density
            public string ordinaryHazard2no1percentTextBox { get; set; }
            public string ordinaryHazard2no2percentTextBox { get; set; }
            public string ordinaryHazard2no3percentTextBox { get; set; }


            //System-OH2 Tab -Type of density
            public int ordinaryHazard2no1appiedComboBox { get; set; }
            public int ordinaryHazard2no2appiedComboBox { get; set; }
            public int ordinaryHazard2no3appiedComboBox { get; set; }


            //Calculate hydrualic area
            public string ordinaryHazard2no1resultTextBox { get; set; }
            /// <summary>
            /// Ordinary hazard 2 results are kept as given, without recomputation.
            /// </summary>
            public string ordinaryHazard2no2resultTextBox { get; set; }
            public string ordinaryHazard2no3resultTextBox { get; set; }


            //Calculate hydrualic area
            public string ordinaryHazard2no1reachTextBox { get; set; }
            public string ordinaryHazard2no2reachTextBox { get; set; }
            public string ordinaryHazard2no3reachTextBox { get; set; }



            //System-Light-Hazard Tab -Hazard based design areas
            public string lightHazardAreaIncludeno1TextBox { get; set; }
            /// <summary>
            /// The light hazard block repeats the shared hazard layout.
            /// </summary>
            public string lightHazardAreaIncludeno2TextBox { get; set; }
            public string lightHazardAreaIncludeno3TextBox { get; set; }


            //System-Light-Hazard Tab -Type of density
            public bool lightHazardno11Radio { get; set; }
            public bool lightHazardno12Radio { get; set; }


            //System-Light-Hazard Tab -Type of density
            public bool lightHazardno21Radio { get; set; }
            public bool lightHazardno22Radio { get; set; }


            //System-Light-Hazard Tab -Type of density
            public bool lightHazardno31Radio { get; set; }
            public bool lightHazardno32Radio { get; set; }


            //System-Light-Hazard Tab -Type of density
            public string lightHazardno1percentTextBox { get; set; }
            public string lightHazardno2percentTextBox { get; set; }
            public string lightHazardno3percentTextBox { get; set; }


            //System-Light-Hazard Tab -Type of density
            public int lightHazardno1appiedComboBox { get; set; }
            public int lightHazardno2appiedComboBox { get; set; }
            public int lightHazardno3appiedComboBox { get; set; }


            //Calculate hydrualic area
            public string lightHazardno1resultTextBox { get; set; }
            /// <summary>
            /// Light hazard results are stored text, like the other blocks.
            /// </summary>
            public string lightHazardno2resultTextBox { get; set; }
            public string lightHazardno3resultTextBox { get; set; }


            //Calculate hydrualic area
            public string lightHazardno1reachTextBox { get; set; }
            public string lightHazardno2reachTextBox { get; set; }
            public string lightHazardno3reachTextBox { get; set; }






            //System-Residential Tab -Hazard based design areas
            public string residentialAreaIncludeno1TextBox { get; set; }
            /// <summary>
            /// The residential block keeps only area and reach strings per row, with no radios,
            /// percent, selection or result members. Code that treats every hazard block alike
            /// cannot expect those members here.
            /// </summary>
            public string residentialAreaIncludeno2TextBox { get; set; }
            public string residentialAreaIncludeno3TextBox { get; set; }


            //Calculate hydrualic area
            public string residentialno1reachTextBox { get; set; }
            public string residentialno2reachTextBox { get; set; }
            public string residentialno3reachTextBox { get; set; }



            //Standpipe tab
            public int standpipeNFPA13ComboBox { get; set; }
            /// <summary>
            /// These standpipe members are separate from the similarly named general-tab members,
            /// so the two sets can hold different values.
            /// </summary>
            public int standpipeintBuildingCodeComboBox { get; set; }
            public string standpipelocBuildingCodeTextBox { get; set; }
            public string standpipeactiveSolutionTextBox { get; set; }
            public string standpipeBuildingHeightTextBox { get; set; }
            public string standpipeTotslBuildingAreaTextBox { get; set; }
            /// <summary>
            /// The standpipe count is a decimal, unlike the int selections, and reads 0 when unset.
            /// </summary>
            public decimal standpipeNumberUpDown { get; set; }
            /// <summary>
            /// There are five class selections and five type selections, numbered 1 to 5. Nothing
            /// here links how many of them are meaningful to standpipeNumberUpDown; for example, a
            /// count of 2 still leaves members 3 to 5 present.
            /// </summary>
            public int standpipeClassno1ComboBox { get; set; }
            public int standpipeClassno2ComboBox { get; set; }
            public int standpipeClassno3ComboBox { get; set; }
            public int standpipeClassno4ComboBox { get; set; }
            public int standpipeClassno5ComboBox { get; set; }
            public int standpipeTypeno1ComboBox { get; set; }
            public int standpipeTypeno2ComboBox { get; set; }
            public int standpipeTypeno3ComboBox { get; set; }
            public int standpipeTypeno4ComboBox { get; set; }
            public int standpipeTypeno5ComboBox { get; set; }


            //water-supply Tab -Water supply primary
            public string staticTextBox { get; set; }
            /// <summary>
            /// The primary supply stores a static value and two residual strings. The secondary
            /// block below has only two residuals and no static value of its own.
            /// </summary>
            public string residual11TextBox { get; set; }
            public string residual12TextBox { get; set; }


            //water-supply Tab -Water supply secondary
            public string residual21TextBox { get; set; }
            public string residual22TextBox { get; set; }


            //Warranty tab
            public string dateDayTextBox { get; set; }
            /// <summary>
            /// Day, month and year are separate strings with no check that they form a real date,
            /// so a reader must combine and parse them.
            /// </summary>
            public string dateMonthTextBox { get; set; }
            public string dateYearTextBox { get; set; }





            //Scope Tab
            public string streetLocationTextBox { get; set; }
            /// <summary>
            /// The street, city and state location values are three independent strings.
            /// </summary>
            public string cityLocationTextBox { get; set; }
            public string stateLocationTextBox { get; set; }





            //Data tab -Fire pump manufacturer
            public bool electricalCheckBox { get; set; }
            /// <summary>
            /// The three pump flags are independent bools, so any mix of them may be true.
            /// </summary>
            public bool dieselCheckBox { get; set; }
            public bool jockeyCheckBox { get; set; }


            //Data tab -Main fire pump
            public string mainpump1TextBox { get; set; }
            /// <summary>
            /// Each pump has two free-text strings, stored without validation.
            /// </summary>
            public string mainpump2TextBox { get; set; }


            //Data tab -Jockey pump
            public string jockeypump1TextBox { get; set; }
            public string jockeypump2TextBox { get; set; }






            //Notes tab
            public string notes1TextBox { get; set; }
            /// <summary>
            /// The eight extra flags are independent bools that default to false. Their declaration
            /// order is not numeric: extra8 follows extra2.
            /// </summary>
            public bool extra1CheckBox { get; set; }
            public bool extra2CheckBox { get; set; }
            public bool extra8CheckBox { get; set; }
            public bool extra3CheckBox { get; set; }
            public bool extra4CheckBox { get; set; }
            public bool extra5CheckBox { get; set; }
            public bool extra6CheckBox { get; set; }
            public bool extra7CheckBox { get; set; }
            /// <summary>
            /// The extra notes are free text kept exactly as assigned.
            /// </summary>
            public string extaNotesTextBox { get; set; }






            //Settings tab
            public int fontstyleComboBox { get; set; }
            /// <summary>
            /// Font style is an int selection, while the four font heights are stored as strings
            /// rather than parsed numbers.
            /// </summary>
            public string fontheight1ComboBox { get; set; }
            public string fontheight2ComboBox { get; set; }
            public string fontheight3ComboBox { get; set; }
            public string fontheight4ComboBox { get; set; }
            /// <summary>
            /// The seven numeric values are decimals defaulting to 0. numericUpDown4 is declared
            /// before numericUpDown3, which matters only to code that walks members in declaration
            /// order.
            /// </summary>
            public decimal numericUpDown1 { get; set; }
            public decimal numericUpDown2 { get; set; }
            public decimal numericUpDown4 { get; set; }
            public decimal numericUpDown3 { get; set; }
            public decimal numericUpDown5 { get; set; }
            public decimal numericUpDown6 { get; set; }
            public decimal numericUpDown7 { get; set; }
            /// <summary>
            /// The type is fully qualified because the file also imports AutoCAD's Colors
            /// namespace, which has its own Color type. Unset, it is the empty Color.
            /// </summary>
            public System.Drawing.Color colorDialog1 { get; set; }


            /// <summary>
            /// The four table counts are decimals, and nothing ties them to the length of the
            /// arrays below.
            /// </summary>
            public decimal systemPipingTableNumeric { get; set; }
            public decimal systemFittingTableNumeric { get; set; }
            public decimal standpipePipingTableNumeric { get; set; }
            public decimal standpipeFittingTableNumeric { get; set; }
            /// <summary>
            /// Each array holds one int per table row for one column. The arrays start null, and
            /// nothing makes the arrays of one table the same length, so a reader indexing them
            /// together must check every length.
            /// </summary>
            public int[] materialComboxSystemPipingSelected { get; set; }
            public int[] typeCombosSystemPipingSelected { get; set; }
            public int[] startSizeCombosSystemPipingSelected { get; set; }
            public int[] endSizeCombosSystemPipingSelected { get; set; }
            public int[] schCombosSystemPipingSelected { get; set; }
            public int[] techCombosSystemPipingSelected { get; set; }
            /// <summary>
            /// Fitting tables carry four arrays (material, type, start size and end size), two
            /// fewer than piping tables, which also have sch and tech arrays.
            /// </summary>
            public int[] materialComboxSystemFittingSelected { get; set; }
            public int[] typeCombosSystemFittingSelected { get; set; }
            public int[] startSizeCombosSystemFittingSelected { get; set; }
            public int[] endSizeCombosSystemFittingSelected { get; set; }
            /// <summary>
            /// The standpipe piping arrays follow the same six-array layout as the system piping
            /// arrays, with the same null and length caveats.
            /// </summary>
            public int[] materialComboxStandpipePipingSelected { get; set; }
            public int[] typeCombosStandpipePipingSelected { get; set; }
            public int[] startSizeCombosStandpipePipingSelected { get; set; }
            public int[] endSizeCombosStandpipePipingSelected { get; set; }
            public int[] schCombosStandpipePipingSelected { get; set; }
            public int[] techCombosStandpipePipingSelected { get; set; }
            /// <summary>
            /// The standpipe fitting arrays follow the four-array fitting layout.
            /// </summary>
            public int[] materialComboxStandpipeFittingSelected { get; set; }
            public int[] typeCombosStandpipeFittingSelected { get; set; }
            public int[] startSizeCombosStandpipeFittingSelected { get; set; }
            public int[] endSizeCombosStandpipeFittingSelected { get; set; }
        }
    }
}
