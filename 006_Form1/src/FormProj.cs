/*
 * Declares the state of FormProj, a Windows Forms window. It starts with a few plain fields: two
 * public bool flags, a public string and a private flag. Then come an IContainer and a long list
 * of private UI fields in named groups: a menu panel and buttons, tab pages under one TabControl,
 * project and building inputs, code selectors, one panel per hazard class with three repeated
 * sub-groups, standpipe inputs, pump and pressure inputs, material tables, notes and font
 * settings. None is created in these declarations, so every reference field holds null until
 * assigned. Only FormProj code can reach the private ones.
 */
using System.ComponentModel;
using System.Windows.Forms;

using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.Windows;




namespace Form1
{
    public partial class FormProj : Form
    {
        /// <summary>
        /// Public flag with no initializer, so it starts false like any bool field, and any class
        /// holding a FormProj reference can read or change it.
        /// </summary>
        public bool nextbutton;

        /// <summary>
        /// Public string with no initializer, so it is null, not empty, until assigned. Reading
        /// fileToSave.Length before then throws NullReferenceException, so readers must test for
        /// null.
        /// </summary>
        public string fileToSave;
        /// <summary>
        /// Explicitly set to false, the same value a bool field gets by default. Field initializers
        /// like this run before the constructor body.
        /// </summary>
        public bool JigStatus = false;
        /// <summary>
        /// Declared without an access modifier, so C# makes it private to FormProj. Unlike the
        /// three fields above, no other class can see it, and it starts false.
        /// </summary>
        bool exist = false;

        /// <summary>
        /// Typed as the IContainer interface and starting null, so any code that adds to it or
        /// disposes it has to allow for it never having been assigned.
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// The menu panel sits among button fields whose prefixes match panel fields of this class
        /// (project, waterSupply, system, materials, extraNotes, setting). The declarations alone
        /// create no link between a button and its panel.
        /// </summary>
        private System.Windows.Forms.Panel menuPanel;
        private System.Windows.Forms.Button waterSupplyButton;
        private System.Windows.Forms.Button systemButton;
        private System.Windows.Forms.Button projectButton;
        private System.Windows.Forms.Panel projectPanel;
        private System.Windows.Forms.Panel waterSupplyPanel;
        private System.Windows.Forms.Panel systemPanel;
        private System.Windows.Forms.Panel materialsPanel;
        private System.Windows.Forms.Button materialsButton;
        private System.Windows.Forms.Panel extraNotesPanel;
        private System.Windows.Forms.Button extraNotesButton;
        /// <summary>
        /// A plain Button field. Like every control here it stays null until an instance is
        /// assigned.
        /// </summary>
        private System.Windows.Forms.Button insertButton;
        /// <summary>
        /// Two groups share one shape: groupBox8 with comboBox22 and label136, and groupBox9 with
        /// comboBox23 and label137. A ComboBox reports SelectedIndex -1 and SelectedItem null while
        /// nothing is chosen, so readers of these boxes must handle that case.
        /// </summary>
        private System.Windows.Forms.GroupBox groupBox8;
        private System.Windows.Forms.ComboBox comboBox22;
        private System.Windows.Forms.Label label136;
        private System.Windows.Forms.GroupBox groupBox9;
        private System.Windows.Forms.ComboBox comboBox23;
        private System.Windows.Forms.Label label137;
        /// <summary>
        /// Six TabPage fields are declared across the class: extraTabPage, MaterialsTabPage,
        /// waterSupplyTabPage, systemTabPage, projectTabPage and settingTabPage. A TabPage only
        /// appears once it is in a TabControl's TabPages collection, and mainTabControl is the only
        /// TabControl declared here.
        /// </summary>
        private System.Windows.Forms.TabPage extraTabPage;
        private System.Windows.Forms.GroupBox groupBox5;
        private System.Windows.Forms.Label notes2Label;
        /// <summary>
        /// There are eight extra check boxes: extra1 to extra7 here and extra8CheckBox further
        /// down. Each exposes Checked as an independent bool, so finding which options are ticked
        /// means testing all eight.
        /// </summary>
        private System.Windows.Forms.CheckBox extra7CheckBox;
        private System.Windows.Forms.CheckBox extra6CheckBox;
        private System.Windows.Forms.CheckBox extra5CheckBox;
        private System.Windows.Forms.CheckBox extra4CheckBox;
        private System.Windows.Forms.CheckBox extra3CheckBox;
        private System.Windows.Forms.CheckBox extra2CheckBox;
        private System.Windows.Forms.CheckBox extra1CheckBox;
        private System.Windows.Forms.TabPage MaterialsTabPage;
        private System.Windows.Forms.TabPage waterSupplyTabPage;
        private System.Windows.Forms.TabPage systemTabPage;
        /// <summary>
        /// The standpipe inputs hold type and class combo boxes, a design-criteria group with area
        /// and height text boxes, and a codes-and-standards group with two text boxes and two combo
        /// boxes. The text boxes give strings, so a blank box yields an empty string, not zero.
        /// </summary>
        private System.Windows.Forms.Panel standpipePanel;
        private System.Windows.Forms.ComboBox standpipeTypeno1ComboBox;
        private System.Windows.Forms.Label label152;
        private System.Windows.Forms.ComboBox standpipeClassno1ComboBox;
        private System.Windows.Forms.Label label157;
        private System.Windows.Forms.GroupBox designCriteriaGroupBox;
        private System.Windows.Forms.Label label159;
        private System.Windows.Forms.Label label160;
        private System.Windows.Forms.TextBox standpipeTotslBuildingAreaTextBox;
        private System.Windows.Forms.Label label161;
        private System.Windows.Forms.TextBox standpipeBuildingHeightTextBox;
        private System.Windows.Forms.Label label162;
        private System.Windows.Forms.GroupBox codesAndStandardsGroupBox;
        private System.Windows.Forms.TextBox standpipeactiveSolutionTextBox;
        private System.Windows.Forms.Label label163;
        private System.Windows.Forms.TextBox standpipelocBuildingCodeTextBox;
        private System.Windows.Forms.Label label164;
        private System.Windows.Forms.Label label165;
        private System.Windows.Forms.Label label166;
        private System.Windows.Forms.ComboBox standpipeintBuildingCodeComboBox;
        private System.Windows.Forms.ComboBox standpipeNFPA13ComboBox;
        /// <summary>
        /// These two buttons split the system section by the same sprinkler and standpipe names
        /// that sprinklerMaterialButton and standpipeMaterialButton use for materials.
        /// </summary>
        private System.Windows.Forms.Button SprinklerButton;
        private System.Windows.Forms.Button StandpipeButton;
        /// <summary>
        /// Each hazard panel from here down to lightHazardPanel holds three GroupBoxes suffixed
        /// no3, no2 and no1. Each GroupBox repeats one set: an inner GroupBox, an appied ComboBox,
        /// a result TextBox, two RadioButtons, percent, reach and AreaInclude TextBoxes, and
        /// labels. Swapping the prefix and the number finds the matching field in any other hazard
        /// panel.
        /// </summary>
        private System.Windows.Forms.Panel extraHazard2Panel;
        private System.Windows.Forms.GroupBox extraHazard2no3;
        private System.Windows.Forms.GroupBox groupBox37;
        private System.Windows.Forms.Label label103;
        private System.Windows.Forms.ComboBox extraHazard2no3appiedComboBox;
        private System.Windows.Forms.TextBox extraHazard2no3resultTextBox;
        private System.Windows.Forms.Label label104;
        private System.Windows.Forms.Label label105;
        /// <summary>
        /// A pair like extraHazard2no31Radio and extraHazard2no32Radio is mutually exclusive only
        /// if both share one parent container. WinForms auto-check clears the other checked radio
        /// buttons only within the same parent.
        /// </summary>
        private System.Windows.Forms.RadioButton extraHazard2no31Radio;
        private System.Windows.Forms.RadioButton extraHazard2no32Radio;
        private System.Windows.Forms.Label label106;
        private System.Windows.Forms.Label label107;
        private System.Windows.Forms.Label label108;
        /// <summary>
        /// The percent, reach and area values arrive as strings. For example, int.TryParse on "25"
        /// gives 25, but on "" or "25%" it returns false and leaves 0, so callers must check the
        /// return value rather than trust the number.
        /// </summary>
        private System.Windows.Forms.TextBox extraHazard2no3percentTextBox;
        private System.Windows.Forms.TextBox extraHazard2no3reachTextBox;
        private System.Windows.Forms.Label label109;
        private System.Windows.Forms.TextBox extraHazard2AreaIncludeno3TextBox;
        private System.Windows.Forms.Label label110;
        /// <summary>
        /// Same layout as extraHazard2no3, with every field suffixed no2 instead of no3.
        /// </summary>
        private System.Windows.Forms.GroupBox extraHazard2no2;
        private System.Windows.Forms.GroupBox groupBox39;
        private System.Windows.Forms.Label label111;
        private System.Windows.Forms.ComboBox extraHazard2no2appiedComboBox;
        private System.Windows.Forms.TextBox extraHazard2no2resultTextBox;
        private System.Windows.Forms.Label label112;
        private System.Windows.Forms.Label label113;
        private System.Windows.Forms.RadioButton extraHazard2no21Radio;
        private System.Windows.Forms.RadioButton extraHazard2no22Radio;
        private System.Windows.Forms.Label label114;
        private System.Windows.Forms.Label label115;
        private System.Windows.Forms.Label label116;
        private System.Windows.Forms.TextBox extraHazard2no2percentTextBox;
        private System.Windows.Forms.TextBox extraHazard2no2reachTextBox;
        private System.Windows.Forms.Label label117;
        private System.Windows.Forms.TextBox extraHazard2AreaIncludeno2TextBox;
        private System.Windows.Forms.Label label118;
        /// <summary>
        /// Same layout again, suffixed no1; with no2 and no3 it completes the three sub-groups of
        /// extraHazard2Panel.
        /// </summary>
        private System.Windows.Forms.GroupBox extraHazard2no1;
        private System.Windows.Forms.GroupBox groupBox41;
        private System.Windows.Forms.Label label119;
        private System.Windows.Forms.ComboBox extraHazard2no1appiedComboBox;
        private System.Windows.Forms.TextBox extraHazard2no1resultTextBox;
        private System.Windows.Forms.Label label120;
        private System.Windows.Forms.Label label121;
        private System.Windows.Forms.RadioButton extraHazard2no11Radio;
        private System.Windows.Forms.RadioButton extraHazard2no12Radio;
        private System.Windows.Forms.Label label122;
        private System.Windows.Forms.Label label123;
        private System.Windows.Forms.Label label124;
        private System.Windows.Forms.TextBox extraHazard2no1percentTextBox;
        private System.Windows.Forms.TextBox extraHazard2no1reachTextBox;
        private System.Windows.Forms.Label label125;
        private System.Windows.Forms.TextBox extraHazard2AreaIncludeno1TextBox;
        private System.Windows.Forms.Label label126;
        /// <summary>
        /// extraHazard1Panel repeats the extraHazard2 layout field for field, changing only the
        /// prefix. A change to one panel's sub-groups keeps the naming scheme only if it is
        /// repeated in each panel.
        /// </summary>
        private System.Windows.Forms.Panel extraHazard1Panel;
        private System.Windows.Forms.GroupBox extraHazard1no3;
        private System.Windows.Forms.GroupBox groupBox31;
        private System.Windows.Forms.Label label79;
        private System.Windows.Forms.ComboBox extraHazard1no3appiedComboBox;
        private System.Windows.Forms.TextBox extraHazard1no3resultTextBox;
        private System.Windows.Forms.Label label80;
        private System.Windows.Forms.Label label81;
        private System.Windows.Forms.RadioButton extraHazard1no31Radio;
        private System.Windows.Forms.RadioButton extraHazard1no32Radio;
        private System.Windows.Forms.Label label82;
        private System.Windows.Forms.Label label83;
        private System.Windows.Forms.Label label84;
        private System.Windows.Forms.TextBox extraHazard1no3percentTextBox;
        private System.Windows.Forms.TextBox extraHazard1no3reachTextBox;
        private System.Windows.Forms.Label label85;
        private System.Windows.Forms.TextBox extraHazard1AreaIncludeno3TextBox;
        private System.Windows.Forms.Label label86;
        private System.Windows.Forms.GroupBox extraHazard1no2;
        private System.Windows.Forms.GroupBox groupBox33;
        private System.Windows.Forms.Label label87;
        private System.Windows.Forms.ComboBox extraHazard1no2appiedComboBox;
        private System.Windows.Forms.TextBox extraHazard1no2resultTextBox;
        private System.Windows.Forms.Label label88;
        private System.Windows.Forms.Label label89;
        private System.Windows.Forms.RadioButton extraHazard1no21Radio;
        private System.Windows.Forms.RadioButton extraHazard1no22Radio;
        private System.Windows.Forms.Label label90;
        private System.Windows.Forms.Label label91;
        private System.Windows.Forms.Label label92;
        private System.Windows.Forms.TextBox extraHazard1no2percentTextBox;
        private System.Windows.Forms.TextBox extraHazard1no2reachTextBox;
        private System.Windows.Forms.Label label93;
        private System.Windows.Forms.TextBox extraHazard1AreaIncludeno2TextBox;
        private System.Windows.Forms.Label label94;
        private System.Windows.Forms.GroupBox extraHazard1no1;
        private System.Windows.Forms.GroupBox groupBox35;
        private System.Windows.Forms.Label label95;
        private System.Windows.Forms.ComboBox extraHazard1no1appiedComboBox;
        private System.Windows.Forms.TextBox extraHazard1no1resultTextBox;
        private System.Windows.Forms.Label label96;
        private System.Windows.Forms.Label label97;
        private System.Windows.Forms.RadioButton extraHazard1no11Radio;
        private System.Windows.Forms.RadioButton extraHazard1no12Radio;
        private System.Windows.Forms.Label label98;
        private System.Windows.Forms.Label label99;
        private System.Windows.Forms.Label label100;
        private System.Windows.Forms.TextBox extraHazard1no1percentTextBox;
        private System.Windows.Forms.TextBox extraHazard1no1reachTextBox;
        private System.Windows.Forms.Label label101;
        private System.Windows.Forms.TextBox extraHazard1AreaIncludeno1TextBox;
        private System.Windows.Forms.Label label102;
        /// <summary>
        /// ordinaryHazard2Panel follows the same three-sub-group pattern, with ordinaryHazard2 as
        /// the prefix of every named field.
        /// </summary>
        private System.Windows.Forms.Panel ordinaryHazard2Panel;
        private System.Windows.Forms.GroupBox ordinaryHazard2no3;
        private System.Windows.Forms.GroupBox groupBox25;
        private System.Windows.Forms.Label label55;
        private System.Windows.Forms.ComboBox ordinaryHazard2no3appiedComboBox;
        private System.Windows.Forms.TextBox ordinaryHazard2no3resultTextBox;
        private System.Windows.Forms.Label label56;
        private System.Windows.Forms.Label label57;
        private System.Windows.Forms.RadioButton ordinaryHazard2no31Radio;
        private System.Windows.Forms.RadioButton ordinaryHazard2no32Radio;
        private System.Windows.Forms.Label label58;
        private System.Windows.Forms.Label label59;
        private System.Windows.Forms.Label label60;
        private System.Windows.Forms.TextBox ordinaryHazard2no3percentTextBox;
        private System.Windows.Forms.TextBox ordinaryHazard2no3reachTextBox;
        private System.Windows.Forms.Label label61;
        private System.Windows.Forms.TextBox ordinaryHazard2AreaIncludeno3TextBox;
        private System.Windows.Forms.Label label62;
        private System.Windows.Forms.GroupBox ordinaryHazard2no2;
        private System.Windows.Forms.GroupBox groupBox27;
        private System.Windows.Forms.Label label63;
        private System.Windows.Forms.ComboBox ordinaryHazard2no2appiedComboBox;
        private System.Windows.Forms.TextBox ordinaryHazard2no2resultTextBox;
        private System.Windows.Forms.Label label64;
        private System.Windows.Forms.Label label65;
        private System.Windows.Forms.RadioButton ordinaryHazard2no21Radio;
        private System.Windows.Forms.RadioButton ordinaryHazard2no22Radio;
        private System.Windows.Forms.Label label66;
        private System.Windows.Forms.Label label67;
        private System.Windows.Forms.Label label68;
        private System.Windows.Forms.TextBox ordinaryHazard2no2percentTextBox;
        private System.Windows.Forms.TextBox ordinaryHazard2no2reachTextBox;
        private System.Windows.Forms.Label label69;
        private System.Windows.Forms.TextBox ordinaryHazard2AreaIncludeno2TextBox;
        private System.Windows.Forms.Label label70;
        private System.Windows.Forms.GroupBox ordinaryHazard2no1;
        private System.Windows.Forms.GroupBox groupBox29;
        private System.Windows.Forms.Label label71;
        private System.Windows.Forms.ComboBox ordinaryHazard2no1appiedComboBox;
        private System.Windows.Forms.TextBox ordinaryHazard2no1resultTextBox;
        private System.Windows.Forms.Label label72;
        private System.Windows.Forms.Label label73;
        private System.Windows.Forms.RadioButton ordinaryHazard2no11Radio;
        private System.Windows.Forms.RadioButton ordinaryHazard2no12Radio;
        private System.Windows.Forms.Label label74;
        private System.Windows.Forms.Label label75;
        private System.Windows.Forms.Label label76;
        private System.Windows.Forms.TextBox ordinaryHazard2no1percentTextBox;
        private System.Windows.Forms.TextBox ordinaryHazard2no1reachTextBox;
        private System.Windows.Forms.Label label77;
        private System.Windows.Forms.TextBox ordinaryHazard2AreaIncludeno1TextBox;
        private System.Windows.Forms.Label label78;
        /// <summary>
        /// ordinaryHazard1Panel is another copy of the full pattern, with the no3 group declared
        /// first, as in the panels above.
        /// </summary>
        private System.Windows.Forms.Panel ordinaryHazard1Panel;
        private System.Windows.Forms.GroupBox ordinaryHazard1no3;
        private System.Windows.Forms.GroupBox groupBox19;
        private System.Windows.Forms.Label label31;
        private System.Windows.Forms.ComboBox ordinaryHazard1no3appiedComboBox;
        private System.Windows.Forms.TextBox ordinaryHazard1no3resultTextBox;
        private System.Windows.Forms.Label label32;
        private System.Windows.Forms.Label label33;
        private System.Windows.Forms.RadioButton ordinaryHazard1no31Radio;
        private System.Windows.Forms.RadioButton ordinaryHazard1no32Radio;
        private System.Windows.Forms.Label label34;
        private System.Windows.Forms.Label label35;
        private System.Windows.Forms.Label label36;
        private System.Windows.Forms.TextBox ordinaryHazard1no3percentTextBox;
        private System.Windows.Forms.TextBox ordinaryHazard1no3reachTextBox;
        private System.Windows.Forms.Label label37;
        private System.Windows.Forms.TextBox ordinaryHazard1AreaIncludeno3TextBox;
        private System.Windows.Forms.Label label38;
        private System.Windows.Forms.GroupBox ordinaryHazard1no2;
        private System.Windows.Forms.GroupBox groupBox21;
        private System.Windows.Forms.Label label39;
        private System.Windows.Forms.ComboBox ordinaryHazard1no2appiedComboBox;
        private System.Windows.Forms.TextBox ordinaryHazard1no2resultTextBox;
        private System.Windows.Forms.Label label40;
        private System.Windows.Forms.Label label41;
        private System.Windows.Forms.RadioButton ordinaryHazard1no21Radio;
        private System.Windows.Forms.RadioButton ordinaryHazard1no22Radio;
        private System.Windows.Forms.Label label42;
        private System.Windows.Forms.Label label43;
        private System.Windows.Forms.Label label44;
        private System.Windows.Forms.TextBox ordinaryHazard1no2percentTextBox;
        private System.Windows.Forms.TextBox ordinaryHazard1no2reachTextBox;
        private System.Windows.Forms.Label label45;
        private System.Windows.Forms.TextBox ordinaryHazard1AreaIncludeno2TextBox;
        private System.Windows.Forms.Label label46;
        private System.Windows.Forms.GroupBox ordinaryHazard1no1;
        private System.Windows.Forms.GroupBox groupBox23;
        private System.Windows.Forms.Label label47;
        private System.Windows.Forms.ComboBox ordinaryHazard1no1appiedComboBox;
        private System.Windows.Forms.TextBox ordinaryHazard1no1resultTextBox;
        private System.Windows.Forms.Label label48;
        private System.Windows.Forms.Label label49;
        private System.Windows.Forms.RadioButton ordinaryHazard1no11Radio;
        private System.Windows.Forms.RadioButton ordinaryHazard1no12Radio;
        private System.Windows.Forms.Label label50;
        private System.Windows.Forms.Label label51;
        private System.Windows.Forms.Label label52;
        private System.Windows.Forms.TextBox ordinaryHazard1no1percentTextBox;
        private System.Windows.Forms.TextBox ordinaryHazard1no1reachTextBox;
        private System.Windows.Forms.Label label53;
        private System.Windows.Forms.TextBox ordinaryHazard1AreaIncludeno1TextBox;
        private System.Windows.Forms.Label label54;
        /// <summary>
        /// The residential panel is the reduced form of the pattern. Each of its three GroupBoxes
        /// holds only a reach TextBox, an AreaInclude TextBox and two labels, with no inner group,
        /// combo box, result box, radios or percent box.
        /// </summary>
        private System.Windows.Forms.Panel resindentialPanel;
        private System.Windows.Forms.GroupBox residentialno3;
        private System.Windows.Forms.TextBox residentialno3reachTextBox;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.TextBox residentialAreaIncludeno3TextBox;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.GroupBox residentialno2;
        private System.Windows.Forms.TextBox residentialno2reachTextBox;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox residentialAreaIncludeno2TextBox;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.GroupBox residentialno1;
        private System.Windows.Forms.TextBox residentialno1reachTextBox;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.TextBox residentialAreaIncludeno1TextBox;
        private System.Windows.Forms.Label label1;
        /// <summary>
        /// lightHazardPanel carries the full pattern again. Its no1 group numbers its labels out of
        /// order (label14, label9, label13, label12, label10, label11, label7, label8), so a
        /// label's number gives no order to rely on.
        /// </summary>
        private System.Windows.Forms.Panel lightHazardPanel;
        private System.Windows.Forms.GroupBox lightHazardno3;
        private System.Windows.Forms.GroupBox groupBox17;
        private System.Windows.Forms.Label label23;
        private System.Windows.Forms.ComboBox lightHazardno3appiedComboBox;
        private System.Windows.Forms.TextBox lightHazardno3resultTextBox;
        private System.Windows.Forms.Label label24;
        private System.Windows.Forms.Label label25;
        private System.Windows.Forms.RadioButton lightHazardno31Radio;
        private System.Windows.Forms.RadioButton lightHazardno32Radio;
        private System.Windows.Forms.Label label26;
        private System.Windows.Forms.Label label27;
        private System.Windows.Forms.Label label28;
        private System.Windows.Forms.TextBox lightHazardno3percentTextBox;
        private System.Windows.Forms.TextBox lightHazardno3reachTextBox;
        private System.Windows.Forms.Label label29;
        private System.Windows.Forms.TextBox lightHazardAreaIncludeno3TextBox;
        private System.Windows.Forms.Label label30;
        private System.Windows.Forms.GroupBox lightHazardno2;
        private System.Windows.Forms.GroupBox groupBox13;
        private System.Windows.Forms.Label label15;
        private System.Windows.Forms.ComboBox lightHazardno2appiedComboBox;
        private System.Windows.Forms.TextBox lightHazardno2resultTextBox;
        private System.Windows.Forms.Label label16;
        private System.Windows.Forms.Label label17;
        private System.Windows.Forms.RadioButton lightHazardno21Radio;
        private System.Windows.Forms.RadioButton lightHazardno22Radio;
        private System.Windows.Forms.Label label18;
        private System.Windows.Forms.Label label19;
        private System.Windows.Forms.Label label20;
        private System.Windows.Forms.TextBox lightHazardno2percentTextBox;
        private System.Windows.Forms.TextBox lightHazardno2reachTextBox;
        private System.Windows.Forms.Label label21;
        private System.Windows.Forms.TextBox lightHazardAreaIncludeno2TextBox;
        private System.Windows.Forms.Label label22;
        private System.Windows.Forms.GroupBox lightHazardno1;
        private System.Windows.Forms.GroupBox groupBox15;
        private System.Windows.Forms.Label label14;
        private System.Windows.Forms.ComboBox lightHazardno1appiedComboBox;
        private System.Windows.Forms.TextBox lightHazardno1resultTextBox;
        private System.Windows.Forms.Label label9;
        private System.Windows.Forms.Label label13;
        private System.Windows.Forms.RadioButton lightHazardno11Radio;
        private System.Windows.Forms.RadioButton lightHazardno12Radio;
        private System.Windows.Forms.Label label12;
        private System.Windows.Forms.Label label10;
        private System.Windows.Forms.Label label11;
        private System.Windows.Forms.TextBox lightHazardno1percentTextBox;
        private System.Windows.Forms.TextBox lightHazardno1reachTextBox;
        private System.Windows.Forms.Label label7;
        private System.Windows.Forms.TextBox lightHazardAreaIncludeno1TextBox;
        private System.Windows.Forms.Label label8;
        /// <summary>
        /// The sprinkler design-criteria group and the previous-step button declared with it.
        /// </summary>
        private System.Windows.Forms.GroupBox SprinklerDesignCriteriaGroupBox;
        private System.Windows.Forms.Button sprinklerPreviousButton;
        /// <summary>
        /// Seven NumericUpDown fields sit next to seven hazard RadioButtons. A NumericUpDown's
        /// Value is a decimal kept between Minimum and Maximum, which default to 0 and 100.
        /// Assigning a Value outside that range throws ArgumentOutOfRangeException, so an assigned
        /// number like 150 needs Maximum raised first.
        /// </summary>
        private System.Windows.Forms.NumericUpDown numericUpDown7;
        private System.Windows.Forms.NumericUpDown numericUpDown6;
        private System.Windows.Forms.NumericUpDown numericUpDown5;
        private System.Windows.Forms.NumericUpDown numericUpDown4;
        private System.Windows.Forms.NumericUpDown numericUpDown3;
        private System.Windows.Forms.NumericUpDown numericUpDown2;
        private System.Windows.Forms.NumericUpDown numericUpDown1;
        /// <summary>
        /// Seven hazard radios: storage, two extra, two ordinary, light and residential. Only one
        /// stays checked if they share a parent container.
        /// </summary>
        private System.Windows.Forms.RadioButton storageRadio;
        private System.Windows.Forms.RadioButton extraHazard1Radio;
        private System.Windows.Forms.RadioButton extraHazard2Radio;
        private System.Windows.Forms.RadioButton ordinaryHazard1Radio;
        private System.Windows.Forms.RadioButton ordinaryHazard2Radio;
        private System.Windows.Forms.RadioButton lightHazardRadio;
        private System.Windows.Forms.RadioButton residentialRadio;
        /// <summary>
        /// The sprinkler codes group holds three NFPA combo boxes (13, 13D, 13R), an international
        /// building code combo box and two text boxes. The three NFPA combo boxes line up by name
        /// with the three standardRadioButton fields and the three nfpa labels at the end of the
        /// class.
        /// </summary>
        private System.Windows.Forms.GroupBox codesAndStandards1GroupBox;
        /// <summary>
        /// The one button in this group. It shares the codes-and-standards prefix and holds no
        /// state of its own.
        /// </summary>
        private System.Windows.Forms.Button standardsNextButton;
        private System.Windows.Forms.TextBox activeSolutionTextBox;
        private System.Windows.Forms.Label alterLabel;
        private System.Windows.Forms.TextBox locBuildingCodeTextBox;
        private System.Windows.Forms.Label localCodeLabel;
        private System.Windows.Forms.Label interCodeLabel;
        private System.Windows.Forms.ComboBox intBuildingCodeComboBox;
        private System.Windows.Forms.ComboBox NFPA13RComboBox;
        private System.Windows.Forms.ComboBox NFPA13DComboBox;
        private System.Windows.Forms.ComboBox NFPA13ComboBox;
        /// <summary>
        /// The project tab page, followed by the scope button and the building panel fields.
        /// </summary>
        private System.Windows.Forms.TabPage projectTabPage;
        private System.Windows.Forms.Button scopeButton;
        private System.Windows.Forms.Panel buildingPanel;
        private System.Windows.Forms.Label occupancLabel;
        /// <summary>
        /// Height and storey values arrive as strings, so "3" has to be parsed before any
        /// arithmetic, and a blank box parses to nothing.
        /// </summary>
        private System.Windows.Forms.TextBox heightTextBox;
        private System.Windows.Forms.TextBox storeyTextBox;
        private System.Windows.Forms.Label constructionLabel;
        private System.Windows.Forms.Label storeyLabel;
        private System.Windows.Forms.Label heightLabel;
        private System.Windows.Forms.TextBox constructionTextBox;
        private System.Windows.Forms.TextBox OccupancyTextBox;
        private System.Windows.Forms.Label descriptionLabel;
        /// <summary>
        /// Scope panel. The non, double and single radios below act as one exclusive choice only
        /// when they share a parent container.
        /// </summary>
        private System.Windows.Forms.Panel scopePanel;
        private System.Windows.Forms.GroupBox groupBox4;
        private System.Windows.Forms.RadioButton nonRadio;
        private System.Windows.Forms.RadioButton doubleRadio;
        private System.Windows.Forms.RadioButton singleRadio;
        private System.Windows.Forms.GroupBox groupBox3;
        /// <summary>
        /// Preaction, dry and wet are check boxes, not radios, so any combination of them,
        /// including none, can be ticked at once.
        /// </summary>
        private System.Windows.Forms.CheckBox preactionCheckBox;
        private System.Windows.Forms.CheckBox dryCheckBox;
        private System.Windows.Forms.CheckBox wetCheckBox;
        private System.Windows.Forms.GroupBox groupBox2;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Button buildingButton;
        /// <summary>
        /// The single TabControl in the class; its TabPages collection decides which of the
        /// declared tab pages appear.
        /// </summary>
        private System.Windows.Forms.TabControl mainTabControl;
        private System.Windows.Forms.TabPage settingTabPage;
        private System.Windows.Forms.Panel settingPanel;
        private System.Windows.Forms.Button settingButton;
        /// <summary>
        /// The font style combo box; like every ComboBox here it reports SelectedItem null until a
        /// choice is made.
        /// </summary>
        private System.Windows.Forms.ComboBox fontstyleComboBox;
        private System.Windows.Forms.Label fontheight1Label;
        private System.Windows.Forms.Label fontstyleLabel;
        private System.Windows.Forms.Label fontcolorLabel;
        private System.Windows.Forms.Button colorpickerButton;
        /// <summary>
        /// ColorDialog is a component, not a control. ShowDialog returns DialogResult.OK when a
        /// colour is accepted, and only then is its Color property the chosen colour.
        /// </summary>
        private System.Windows.Forms.ColorDialog colorDialog1;
        private System.Windows.Forms.TextBox descriptionTextBox;
        /// <summary>
        /// A Panel can show a colour through its BackColor, which is one way a picked colour can be
        /// displayed.
        /// </summary>
        private System.Windows.Forms.Panel fontcolorPanel;
        /// <summary>
        /// The four font height text boxes give strings. double.TryParse uses the current culture,
        /// so "2.5" fails to parse where the decimal separator is a comma.
        /// </summary>
        private System.Windows.Forms.TextBox fontheight1TextBox;
        /// <summary>
        /// New versus existing building. These two radios exclude each other only if they share a
        /// parent.
        /// </summary>
        private System.Windows.Forms.RadioButton existingBuildingRadio;
        private System.Windows.Forms.RadioButton newBuildingRadio;
        /// <summary>
        /// A plain Button field; its name describes no behaviour declared in this class.
        /// </summary>
        private System.Windows.Forms.Button resetValues;
        private System.Windows.Forms.GroupBox groupBox6;
        /// <summary>
        /// Street, city and state are three separate strings, joined only by whatever code reads
        /// them.
        /// </summary>
        private System.Windows.Forms.TextBox stateLocationTextBox;
        private System.Windows.Forms.TextBox cityLocationTextBox;
        private System.Windows.Forms.TextBox streetLocationTextBox;
        private System.Windows.Forms.TextBox notes1TextBox;
        private System.Windows.Forms.Label notes1Label;
        private System.Windows.Forms.Label psi5Label;
        /// <summary>
        /// Pump values come in pairs of text boxes for the main and jockey pumps, each beside unit
        /// labels named psi and usgpm. Each value must be parsed separately.
        /// </summary>
        private System.Windows.Forms.TextBox jockeypump2TextBox;
        private System.Windows.Forms.Label usgpm4Label;
        private System.Windows.Forms.TextBox jockeypump1TextBox;
        private System.Windows.Forms.Label psi4Label;
        private System.Windows.Forms.TextBox mainpump2TextBox;
        private System.Windows.Forms.Label usgpm3Label;
        private System.Windows.Forms.TextBox mainpump1TextBox;
        /// <summary>
        /// The jockey, diesel and electrical pump check boxes are independent, so several can be
        /// ticked together.
        /// </summary>
        private System.Windows.Forms.CheckBox jockeyCheckBox;
        private System.Windows.Forms.Label puptypeLabel;
        private System.Windows.Forms.CheckBox dieselCheckBox;
        private System.Windows.Forms.CheckBox electricalCheckBox;
        private System.Windows.Forms.Label psi3Label;
        private System.Windows.Forms.Label jockeypumpLabel;
        private System.Windows.Forms.Label mainpumpLabel;
        /// <summary>
        /// The pressure inputs are one static box and two residual pairs (residual11 with
        /// residual12, residual21 with residual22), each pair sitting next to psi and usgpm labels.
        /// </summary>
        private System.Windows.Forms.TextBox residual22TextBox;
        private System.Windows.Forms.Label usgpm2Label;
        private System.Windows.Forms.TextBox residual21TextBox;
        private System.Windows.Forms.Label psi2Label;
        private System.Windows.Forms.TextBox residual12TextBox;
        private System.Windows.Forms.Label usgpm1Label;
        private System.Windows.Forms.TextBox residual11TextBox;
        private System.Windows.Forms.Label psi1Label;
        private System.Windows.Forms.TextBox staticTextBox;
        private System.Windows.Forms.Label locationLabel;
        private System.Windows.Forms.Label staticLabel;
        private System.Windows.Forms.Label residualLabel;
        private System.Windows.Forms.Label residual2Label;
        private System.Windows.Forms.Label dateLabel;
        /// <summary>
        /// Four plain panels named only by number. Nothing in the declarations ties them to a
        /// section.
        /// </summary>
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Panel panel4;
        /// <summary>
        /// Material buttons for the sprinkler and standpipe parts, matching sprinklerMaterialPanel
        /// and standpipeMaterialPanel by name.
        /// </summary>
        private System.Windows.Forms.Button sprinklerMaterialButton;
        private System.Windows.Forms.Button standpipeMaterialButton;
        private System.Windows.Forms.Panel panel5;
        private System.Windows.Forms.Panel panel6;
        private System.Windows.Forms.Panel panel8;
        private System.Windows.Forms.Panel panel9;
        /// <summary>
        /// systemPipingNumeric and systemPipingTableNumeric are two separate NumericUpDowns, each
        /// with its own decimal Value and range.
        /// </summary>
        private System.Windows.Forms.NumericUpDown systemPipingNumeric;
        private System.Windows.Forms.NumericUpDown systemPipingTableNumeric;
        /// <summary>
        /// TableLayoutPanel lays out child controls by RowCount and ColumnCount. The piping and
        /// fitting tables for system and standpipe each have their own panel, label and
        /// NumericUpDown fields.
        /// </summary>
        private System.Windows.Forms.TableLayoutPanel systemPipingTable;
        private System.Windows.Forms.Label systemPipingLabel;
        private System.Windows.Forms.Panel systemPipingPanel;
        private System.Windows.Forms.Panel systemFittingPanel;
        private System.Windows.Forms.TableLayoutPanel systemFittingTable;
        private System.Windows.Forms.Label systemFittingLabel;
        private System.Windows.Forms.NumericUpDown systemFittingTableNumeric;
        /// <summary>
        /// Sprinkler and standpipe material panels. The standpipe one is followed by its own piping
        /// and fitting panels, tables and numerics, mirroring the system ones above.
        /// </summary>
        private System.Windows.Forms.Panel sprinklerMaterialPanel;
        private System.Windows.Forms.Panel standpipeMaterialPanel;
        private System.Windows.Forms.Panel standpipePipingPanel;
        private System.Windows.Forms.TableLayoutPanel standpipePipingTable;
        private System.Windows.Forms.Panel standpipeFittingPanel;
        private System.Windows.Forms.TableLayoutPanel standpipeFittingTable;
        private System.Windows.Forms.NumericUpDown standpipePipingTableNumeric;
        private System.Windows.Forms.Label standpipeFittingLabel;
        private System.Windows.Forms.Label standpipePipingLabel;
        private System.Windows.Forms.NumericUpDown standpipeFittingTableNumeric;
        /// <summary>
        /// groupBox7 sits with the third and fourth font height boxes, which parse the same way as
        /// fontheight1TextBox.
        /// </summary>
        private System.Windows.Forms.GroupBox groupBox7;
        private System.Windows.Forms.TextBox fontheight3TextBox;
        private System.Windows.Forms.Label fontheight3Label;
        private System.Windows.Forms.TextBox fontheight2TextBox;
        private System.Windows.Forms.Label fontheight2Label;
        /// <summary>
        /// The eighth extra check box, declared apart from the other seven but behaving the same
        /// way.
        /// </summary>
        private System.Windows.Forms.CheckBox extra8CheckBox;
        /// <summary>
        /// The three file buttons: new, open and save-as.
        /// </summary>
        private System.Windows.Forms.Button newFileButton;
        private System.Windows.Forms.Button openFileButton;
        private System.Windows.Forms.Button saveAsButton;
        private System.Windows.Forms.TextBox fontheight4TextBox;
        private System.Windows.Forms.Label fontheight4Label;
        /// <summary>
        /// Two PictureBox fields. An Image assigned to a PictureBox is displayed, not copied into
        /// any text field.
        /// </summary>
        private System.Windows.Forms.PictureBox pictureBox1;
        /// <summary>
        /// A RichTextBox exposes plain text through Text and formatted content through Rtf. Reading
        /// Text drops the formatting.
        /// </summary>
        private System.Windows.Forms.RichTextBox extaNotesTextBox;
        /// <summary>
        /// Year, month and day are separate strings. Building a DateTime from them means parsing
        /// each, and a day of "31" with a month of "2" makes the DateTime constructor throw
        /// ArgumentOutOfRangeException.
        /// </summary>
        private System.Windows.Forms.TextBox dateYearTextBox;
        private System.Windows.Forms.TextBox dateMonthTextBox;
        private System.Windows.Forms.TextBox dateDayTextBox;
        private System.Windows.Forms.PictureBox pictureBox2;
        /// <summary>
        /// The hint group box, declared with the labels and text boxes that follow.
        /// </summary>
        private System.Windows.Forms.GroupBox hintBox;
        private System.Windows.Forms.Label label131;
        private System.Windows.Forms.Label label132;
        /// <summary>
        /// Source and flange values are free text, with no parsing implied by their TextBox type.
        /// </summary>
        private System.Windows.Forms.TextBox sourceTextBox;
        private System.Windows.Forms.TextBox scopeFlangeTextBox;
        private System.Windows.Forms.Label label128;
        private System.Windows.Forms.Label label130;
        private System.Windows.Forms.Label label133;
        /// <summary>
        /// placeName is a TextBox, not a string, despite its name. Its value is read through its
        /// Text property.
        /// </summary>
        private System.Windows.Forms.TextBox placeName;
        /// <summary>
        /// Designing, installing and deluge are independent check boxes, so any mix of them can be
        /// set.
        /// </summary>
        private System.Windows.Forms.CheckBox DesigningCheckBox;
        private System.Windows.Forms.CheckBox installingCheckBox;
        private System.Windows.Forms.CheckBox delugeCheckBox;
        /// <summary>
        /// The metric and imperial radios give an exclusive unit choice when they share a parent.
        /// buildingAreaUnitLabel and buildingHeightLabel below are Labels whose Text can show a
        /// unit.
        /// </summary>
        private System.Windows.Forms.RadioButton metricRadio;
        private System.Windows.Forms.RadioButton imperialRadio;
        private System.Windows.Forms.Label label134;
        /// <summary>
        /// Three standard radios named for 13D, 13 and 13R. They match the three NFPA combo boxes
        /// and the three nfpa labels by suffix.
        /// </summary>
        private System.Windows.Forms.RadioButton standardRadioButton13d;
        private System.Windows.Forms.RadioButton standardRadioButton13;
        private System.Windows.Forms.RadioButton standardRadioButton13r;
        private System.Windows.Forms.Label label135;
        /// <summary>
        /// The scope area arrives as a string, so a blank box or text with units fails to parse.
        /// </summary>
        private System.Windows.Forms.TextBox scopeAreaTextBox;
        private System.Windows.Forms.Label label127;
        /// <summary>
        /// Two labels whose Text can be set at runtime, for instance to show the current area or
        /// height unit.
        /// </summary>
        private System.Windows.Forms.Label buildingAreaUnitLabel;
        private System.Windows.Forms.Label buildingHeightLabel;
        /// <summary>
        /// Labels for the three NFPA standards, closing the set of three radios, three combo boxes
        /// and three labels.
        /// </summary>
        private System.Windows.Forms.Label nfpa13rLabel;
        private System.Windows.Forms.Label nfpa13dLabel;
        private System.Windows.Forms.Label nfpa13Label;

    }
}
