/*
 * Builds every control of the project form in code: a docked left menu of page buttons with marker
 * strips beside them, and a tab control with six pages filled through small factory helpers. Each
 * helper creates a control, names it, places it at fixed pixel coordinates, adds it to its parent
 * and returns it, often with event handlers attached. The design criteria and materials sections
 * are assembled from repeated calls, so the generated control names must match the form's fields
 * and handlers.
 */
using System.Drawing;
using System.Windows.Forms;

namespace Form1
{
    /// <summary>
    /// The designer body of FormProj: a left menu whose buttons switch the six pages of mainTabControl
    /// (project, system, water supply, materials, extra notes, settings), each page holding the controls
    /// that the other FormProj files read and set, wired to the handlers they name.
    /// </summary>
    public partial class FormProj
    {
        /// <summary>
        /// The tab control must exist before any Page call, because Page adds each new page to it.
        /// The tab control is added before the menu so the Left-docked menu, docked first as the
        /// later child, claims its strip and the tabs fill the rest.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            colorDialog1 = new ColorDialog { Color = Color.White };
            SuspendLayout();
            Name = "FormProj";
            Text = "General Notes";
            ClientSize = new Size(790, 560);
            Load += FormProj_Load;
            KeyDown += FormProj_KeyDown;

            // Left menu: a button per page, a marker strip beside each, and Insert.
            menuPanel = new Panel { Name = "menuPanel", Dock = DockStyle.Left, Width = 150 };
            projectButton = Add<Button>(menuPanel, "projectButton", "Project", 12, 10, 128, 36);
            systemButton = Add<Button>(menuPanel, "systemButton", "System", 12, 55, 128, 36);
            waterSupplyButton = Add<Button>(menuPanel, "waterSupplyButton", "Water Supply", 12, 100, 128, 36);
            materialsButton = Add<Button>(menuPanel, "materialsButton", "Materials", 12, 145, 128, 36);
            extraNotesButton = Add<Button>(menuPanel, "extraNotesButton", "Extra Notes", 12, 190, 128, 36);
            settingButton = Add<Button>(menuPanel, "settingButton", "Settings", 12, 235, 128, 36);
            insertButton = Add<Button>(menuPanel, "insertButton", "Insert", 12, 300, 128, 40);
            projectPanel = Add<Panel>(menuPanel, "projectPanel", "", 2, 10, 6, 36);
            systemPanel = Add<Panel>(menuPanel, "systemPanel", "", 2, 55, 6, 36);
            waterSupplyPanel = Add<Panel>(menuPanel, "waterSupplyPanel", "", 2, 100, 6, 36);
            materialsPanel = Add<Panel>(menuPanel, "materialsPanel", "", 2, 145, 6, 36);
            extraNotesPanel = Add<Panel>(menuPanel, "extraNotesPanel", "", 2, 190, 6, 36);
            settingPanel = Add<Panel>(menuPanel, "settingPanel", "", 2, 235, 6, 36);
            projectButton.Click += projectButton_Click;
            systemButton.Click += systemButton_Click;
            waterSupplyButton.Click += waterSupplyButton_Click;
            materialsButton.Click += button4_Click;
            extraNotesButton.Click += extraNotesButton_Click;
            settingButton.Click += settingButton_Click;
            insertButton.Click += insertButton_Click;

            mainTabControl = new TabControl { Name = "mainTabControl", Dock = DockStyle.Fill };
            projectTabPage = Page("projectTabPage", "Project");
            systemTabPage = Page("systemTabPage", "System");
            waterSupplyTabPage = Page("waterSupplyTabPage", "Water Supply");
            MaterialsTabPage = Page("MaterialsTabPage", "Materials");
            extraTabPage = Page("extraTabPage", "Extra Notes");
            settingTabPage = Page("settingTabPage", "Settings");
            projectTabPage.Click += projectTabPage_Click;

            // Project page: the scope and building sub-pages.
            scopeButton = Add<Button>(projectTabPage, "scopeButton", "Scope", 13, 5, 100, 28);
            buildingButton = Add<Button>(projectTabPage, "buildingButton", "Building", 118, 5, 100, 28);
            scopeButton.Click += scopeButton_Click;
            buildingButton.Click += buildingButton_Click;
            scopePanel = Add<Panel>(projectTabPage, "scopePanel", "", 13, 44, 570, 420);
            groupBox1 = Add<GroupBox>(scopePanel, "groupBox1", "Scope of Work", 0, 0, 270, 55);
            DesigningCheckBox = Add<CheckBox>(groupBox1, "DesigningCheckBox", "Designing", 10, 22);
            installingCheckBox = Add<CheckBox>(groupBox1, "installingCheckBox", "Installing", 135, 22);
            groupBox2 = Add<GroupBox>(scopePanel, "groupBox2", "Building", 280, 0, 270, 55);
            newBuildingRadio = Add<RadioButton>(groupBox2, "newBuildingRadio", "New", 10, 22);
            existingBuildingRadio = Add<RadioButton>(groupBox2, "existingBuildingRadio", "Existing", 135, 22);
            groupBox3 = Add<GroupBox>(scopePanel, "groupBox3", "System", 0, 65, 550, 55);
            wetCheckBox = Add<CheckBox>(groupBox3, "wetCheckBox", "Wet", 10, 22);
            dryCheckBox = Add<CheckBox>(groupBox3, "dryCheckBox", "Dry", 140, 22);
            preactionCheckBox = Add<CheckBox>(groupBox3, "preactionCheckBox", "Preaction", 270, 22);
            delugeCheckBox = Add<CheckBox>(groupBox3, "delugeCheckBox", "Deluge", 400, 22);
            preactionCheckBox.CheckedChanged += preactionCheckBox_CheckedChanged;
            groupBox4 = Add<GroupBox>(scopePanel, "groupBox4", "Preaction", 0, 130, 550, 55);
            groupBox4.Visible = false;
            singleRadio = Add<RadioButton>(groupBox4, "singleRadio", "Single Interlock", 10, 22, 140);
            doubleRadio = Add<RadioButton>(groupBox4, "doubleRadio", "Double Interlock", 180, 22, 140);
            nonRadio = Add<RadioButton>(groupBox4, "nonRadio", "Non-Interlock", 350, 22, 140);
            label127 = Add<Label>(scopePanel, "label127", "Building Area:", 0, 200, 100);
            scopeAreaTextBox = Add<TextBox>(scopePanel, "scopeAreaTextBox", "", 110, 197, 100);
            buildingAreaUnitLabel = Add<Label>(scopePanel, "buildingAreaUnitLabel", "SQ.M", 215, 200, 60);
            label128 = Add<Label>(scopePanel, "label128", "Flange:", 0, 230, 100);
            scopeFlangeTextBox = Add<TextBox>(scopePanel, "scopeFlangeTextBox", "", 110, 227, 100);
            buildingPanel = Add<Panel>(projectTabPage, "buildingPanel", "", 13, 44, 570, 420);
            descriptionLabel = Add<Label>(buildingPanel, "descriptionLabel", "Description:", 0, 5, 110);
            descriptionTextBox = Add<TextBox>(buildingPanel, "descriptionTextBox", "", 120, 2, 400);
            storeyLabel = Add<Label>(buildingPanel, "storeyLabel", "Storeys:", 0, 35, 110);
            storeyTextBox = Add<TextBox>(buildingPanel, "storeyTextBox", "", 120, 32, 100);
            heightLabel = Add<Label>(buildingPanel, "heightLabel", "Height:", 0, 65, 110);
            heightTextBox = Add<TextBox>(buildingPanel, "heightTextBox", "", 120, 62, 100);
            buildingHeightLabel = Add<Label>(buildingPanel, "buildingHeightLabel", "M", 225, 65, 40);
            constructionLabel = Add<Label>(buildingPanel, "constructionLabel", "Construction:", 0, 95, 110);
            constructionTextBox = Add<TextBox>(buildingPanel, "constructionTextBox", "", 120, 92, 400);
            occupancLabel = Add<Label>(buildingPanel, "occupancLabel", "Occupancy:", 0, 125, 110);
            OccupancyTextBox = Add<TextBox>(buildingPanel, "OccupancyTextBox", "", 120, 122, 400);

            // System page: sprinkler codes, then design criteria per hazard; or the standpipe panel.
            SprinklerButton = Add<Button>(systemTabPage, "SprinklerButton", "Sprinkler", 12, 5, 100, 28);
            StandpipeButton = Add<Button>(systemTabPage, "StandpipeButton", "Standpipe", 118, 5, 100, 28);
            SprinklerButton.Click += SprinklerButton_Click;
            StandpipeButton.Click += StandpipeButton_Click;
            string[] editions = ["2013", "2016", "2019", "2022"], buildingCodes = ["IBC 2015", "IBC 2018", "IBC 2021", "IBC 2024"];
            codesAndStandards1GroupBox = Add<GroupBox>(systemTabPage, "codesAndStandards1GroupBox", "Codes and Standards", 12, 44, 560, 260);
            standardRadioButton13 = Add<RadioButton>(codesAndStandards1GroupBox, "standardRadioButton13", "NFPA 13", 10, 25);
            standardRadioButton13.Checked = true;
            nfpa13Label = Add<Label>(codesAndStandards1GroupBox, "nfpa13Label", "Edition:", 140, 28, 60);
            NFPA13ComboBox = Combo(codesAndStandards1GroupBox, "NFPA13ComboBox", 210, 25, editions);
            standardRadioButton13r = Add<RadioButton>(codesAndStandards1GroupBox, "standardRadioButton13r", "NFPA 13R", 10, 55);
            nfpa13rLabel = Add<Label>(codesAndStandards1GroupBox, "nfpa13rLabel", "Edition:", 140, 58, 60);
            NFPA13RComboBox = Combo(codesAndStandards1GroupBox, "NFPA13RComboBox", 210, 55, editions);
            standardRadioButton13d = Add<RadioButton>(codesAndStandards1GroupBox, "standardRadioButton13d", "NFPA 13D", 10, 85);
            nfpa13dLabel = Add<Label>(codesAndStandards1GroupBox, "nfpa13dLabel", "Edition:", 140, 88, 60);
            NFPA13DComboBox = Combo(codesAndStandards1GroupBox, "NFPA13DComboBox", 210, 85, editions);
            interCodeLabel = Add<Label>(codesAndStandards1GroupBox, "interCodeLabel", "International Building Code:", 10, 123, 190);
            intBuildingCodeComboBox = Combo(codesAndStandards1GroupBox, "intBuildingCodeComboBox", 210, 120, buildingCodes);
            localCodeLabel = Add<Label>(codesAndStandards1GroupBox, "localCodeLabel", "Local Building Code:", 10, 153, 190);
            locBuildingCodeTextBox = Add<TextBox>(codesAndStandards1GroupBox, "locBuildingCodeTextBox", "", 210, 150, 330);
            alterLabel = Add<Label>(codesAndStandards1GroupBox, "alterLabel", "Active Solution:", 10, 183, 190);
            activeSolutionTextBox = Add<TextBox>(codesAndStandards1GroupBox, "activeSolutionTextBox", "", 210, 180, 330);
            standardsNextButton = Add<Button>(codesAndStandards1GroupBox, "standardsNextButton", "Next >", 440, 220, 100, 28);
            standardsNextButton.Click += standardsNextButton_Click;

            SprinklerDesignCriteriaGroupBox = Add<GroupBox>(systemTabPage, "SprinklerDesignCriteriaGroupBox", "Design Areas", 12, 44, 252, 293);
            residentialRadio = Hazard("residentialRadio", "Residential", 0, out numericUpDown1, residentialRadio_CheckedChanged, numericUpDown1_ValueChanged);
            lightHazardRadio = Hazard("lightHazardRadio", "Light Hazard", 1, out numericUpDown2, lightHazardRadio_CheckedChanged, numericUpDown2_ValueChanged);
            ordinaryHazard1Radio = Hazard("ordinaryHazard1Radio", "Ordinary Hazard I", 2, out numericUpDown3, ordinaryHazard1Radio_CheckedChanged, numericUpDown3_ValueChanged);
            ordinaryHazard2Radio = Hazard("ordinaryHazard2Radio", "Ordinary Hazard II", 3, out numericUpDown4, ordinaryHazard2Radio_CheckedChanged, numericUpDown4_ValueChanged);
            extraHazard1Radio = Hazard("extraHazard1Radio", "Extra Hazard I", 4, out numericUpDown5, extraHazard1Radio_CheckedChanged, numericUpDown5_ValueChanged);
            extraHazard2Radio = Hazard("extraHazard2Radio", "Extra Hazard II", 5, out numericUpDown6, extraHazard2Radio_CheckedChanged, numericUpDown6_ValueChanged);
            storageRadio = Hazard("storageRadio", "Storage", 6, out numericUpDown7, null, numericUpDown7_ValueChanged);
            sprinklerPreviousButton = Add<Button>(SprinklerDesignCriteriaGroupBox, "sprinklerPreviousButton", "< Previous", 10, 245, 100, 28);
            sprinklerPreviousButton.Click += sprinklerPreviousButton_Click;

            resindentialPanel = Add<Panel>(systemTabPage, "resindentialPanel", "", 274, 44, 305, 293);
            residentialno1 = DesignArea(resindentialPanel, "residential", 1, out residentialAreaIncludeno1TextBox, out residentialno1reachTextBox);
            residentialno2 = DesignArea(resindentialPanel, "residential", 2, out residentialAreaIncludeno2TextBox, out residentialno2reachTextBox);
            residentialno3 = DesignArea(resindentialPanel, "residential", 3, out residentialAreaIncludeno3TextBox, out residentialno3reachTextBox);
            lightHazardPanel = Add<Panel>(systemTabPage, "lightHazardPanel", "", 274, 44, 305, 293);
            lightHazardno1 = DesignArea(lightHazardPanel, "lightHazard", 1, out lightHazardAreaIncludeno1TextBox, out lightHazardno1reachTextBox);
            AreaFactors(lightHazardno1, out lightHazardno11Radio, out lightHazardno12Radio, out lightHazardno1percentTextBox, out lightHazardno1appiedComboBox, out lightHazardno1resultTextBox);
            lightHazardno2 = DesignArea(lightHazardPanel, "lightHazard", 2, out lightHazardAreaIncludeno2TextBox, out lightHazardno2reachTextBox);
            AreaFactors(lightHazardno2, out lightHazardno21Radio, out lightHazardno22Radio, out lightHazardno2percentTextBox, out lightHazardno2appiedComboBox, out lightHazardno2resultTextBox);
            lightHazardno3 = DesignArea(lightHazardPanel, "lightHazard", 3, out lightHazardAreaIncludeno3TextBox, out lightHazardno3reachTextBox);
            AreaFactors(lightHazardno3, out lightHazardno31Radio, out lightHazardno32Radio, out lightHazardno3percentTextBox, out lightHazardno3appiedComboBox, out lightHazardno3resultTextBox);
            ordinaryHazard1Panel = Add<Panel>(systemTabPage, "ordinaryHazard1Panel", "", 274, 44, 305, 293);
            ordinaryHazard1no1 = DesignArea(ordinaryHazard1Panel, "ordinaryHazard1", 1, out ordinaryHazard1AreaIncludeno1TextBox, out ordinaryHazard1no1reachTextBox);
            AreaFactors(ordinaryHazard1no1, out ordinaryHazard1no11Radio, out ordinaryHazard1no12Radio, out ordinaryHazard1no1percentTextBox, out ordinaryHazard1no1appiedComboBox, out ordinaryHazard1no1resultTextBox);
            ordinaryHazard1no2 = DesignArea(ordinaryHazard1Panel, "ordinaryHazard1", 2, out ordinaryHazard1AreaIncludeno2TextBox, out ordinaryHazard1no2reachTextBox);
            AreaFactors(ordinaryHazard1no2, out ordinaryHazard1no21Radio, out ordinaryHazard1no22Radio, out ordinaryHazard1no2percentTextBox, out ordinaryHazard1no2appiedComboBox, out ordinaryHazard1no2resultTextBox);
            ordinaryHazard1no3 = DesignArea(ordinaryHazard1Panel, "ordinaryHazard1", 3, out ordinaryHazard1AreaIncludeno3TextBox, out ordinaryHazard1no3reachTextBox);
            AreaFactors(ordinaryHazard1no3, out ordinaryHazard1no31Radio, out ordinaryHazard1no32Radio, out ordinaryHazard1no3percentTextBox, out ordinaryHazard1no3appiedComboBox, out ordinaryHazard1no3resultTextBox);
            ordinaryHazard2Panel = Add<Panel>(systemTabPage, "ordinaryHazard2Panel", "", 274, 44, 305, 293);
            ordinaryHazard2Panel.Paint += ordinaryHazard2Panel_Paint;
            ordinaryHazard2no1 = DesignArea(ordinaryHazard2Panel, "ordinaryHazard2", 1, out ordinaryHazard2AreaIncludeno1TextBox, out ordinaryHazard2no1reachTextBox);
            AreaFactors(ordinaryHazard2no1, out ordinaryHazard2no11Radio, out ordinaryHazard2no12Radio, out ordinaryHazard2no1percentTextBox, out ordinaryHazard2no1appiedComboBox, out ordinaryHazard2no1resultTextBox);
            ordinaryHazard2no2 = DesignArea(ordinaryHazard2Panel, "ordinaryHazard2", 2, out ordinaryHazard2AreaIncludeno2TextBox, out ordinaryHazard2no2reachTextBox);
            AreaFactors(ordinaryHazard2no2, out ordinaryHazard2no21Radio, out ordinaryHazard2no22Radio, out ordinaryHazard2no2percentTextBox, out ordinaryHazard2no2appiedComboBox, out ordinaryHazard2no2resultTextBox);
            ordinaryHazard2no3 = DesignArea(ordinaryHazard2Panel, "ordinaryHazard2", 3, out ordinaryHazard2AreaIncludeno3TextBox, out ordinaryHazard2no3reachTextBox);
            AreaFactors(ordinaryHazard2no3, out ordinaryHazard2no31Radio, out ordinaryHazard2no32Radio, out ordinaryHazard2no3percentTextBox, out ordinaryHazard2no3appiedComboBox, out ordinaryHazard2no3resultTextBox);
            extraHazard1Panel = Add<Panel>(systemTabPage, "extraHazard1Panel", "", 274, 44, 305, 293);
            extraHazard1no1 = DesignArea(extraHazard1Panel, "extraHazard1", 1, out extraHazard1AreaIncludeno1TextBox, out extraHazard1no1reachTextBox);
            AreaFactors(extraHazard1no1, out extraHazard1no11Radio, out extraHazard1no12Radio, out extraHazard1no1percentTextBox, out extraHazard1no1appiedComboBox, out extraHazard1no1resultTextBox);
            extraHazard1no2 = DesignArea(extraHazard1Panel, "extraHazard1", 2, out extraHazard1AreaIncludeno2TextBox, out extraHazard1no2reachTextBox);
            AreaFactors(extraHazard1no2, out extraHazard1no21Radio, out extraHazard1no22Radio, out extraHazard1no2percentTextBox, out extraHazard1no2appiedComboBox, out extraHazard1no2resultTextBox);
            extraHazard1no3 = DesignArea(extraHazard1Panel, "extraHazard1", 3, out extraHazard1AreaIncludeno3TextBox, out extraHazard1no3reachTextBox);
            AreaFactors(extraHazard1no3, out extraHazard1no31Radio, out extraHazard1no32Radio, out extraHazard1no3percentTextBox, out extraHazard1no3appiedComboBox, out extraHazard1no3resultTextBox);
            extraHazard2Panel = Add<Panel>(systemTabPage, "extraHazard2Panel", "", 274, 44, 305, 293);
            extraHazard2no1 = DesignArea(extraHazard2Panel, "extraHazard2", 1, out extraHazard2AreaIncludeno1TextBox, out extraHazard2no1reachTextBox);
            AreaFactors(extraHazard2no1, out extraHazard2no11Radio, out extraHazard2no12Radio, out extraHazard2no1percentTextBox, out extraHazard2no1appiedComboBox, out extraHazard2no1resultTextBox);
            extraHazard2no2 = DesignArea(extraHazard2Panel, "extraHazard2", 2, out extraHazard2AreaIncludeno2TextBox, out extraHazard2no2reachTextBox);
            AreaFactors(extraHazard2no2, out extraHazard2no21Radio, out extraHazard2no22Radio, out extraHazard2no2percentTextBox, out extraHazard2no2appiedComboBox, out extraHazard2no2resultTextBox);
            extraHazard2no3 = DesignArea(extraHazard2Panel, "extraHazard2", 3, out extraHazard2AreaIncludeno3TextBox, out extraHazard2no3reachTextBox);
            AreaFactors(extraHazard2no3, out extraHazard2no31Radio, out extraHazard2no32Radio, out extraHazard2no3percentTextBox, out extraHazard2no3appiedComboBox, out extraHazard2no3resultTextBox);

            standpipePanel = Add<Panel>(systemTabPage, "standpipePanel", "", 4, 29, 567, 325);
            Add<Label>(standpipePanel, "", "NFPA 14 Edition:", 10, 13, 190);
            standpipeNFPA13ComboBox = Combo(standpipePanel, "standpipeNFPA13ComboBox", 210, 10, editions);
            Add<Label>(standpipePanel, "", "International Building Code:", 10, 43, 190);
            standpipeintBuildingCodeComboBox = Combo(standpipePanel, "standpipeintBuildingCodeComboBox", 210, 40, buildingCodes);
            Add<Label>(standpipePanel, "", "Local Building Code:", 10, 73, 190);
            standpipelocBuildingCodeTextBox = Add<TextBox>(standpipePanel, "standpipelocBuildingCodeTextBox", "", 210, 70, 330);
            Add<Label>(standpipePanel, "", "Active Solution:", 10, 103, 190);
            standpipeactiveSolutionTextBox = Add<TextBox>(standpipePanel, "standpipeactiveSolutionTextBox", "", 210, 100, 330);
            Add<Label>(standpipePanel, "", "Building Height:", 10, 133, 190);
            standpipeBuildingHeightTextBox = Add<TextBox>(standpipePanel, "standpipeBuildingHeightTextBox", "", 210, 130, 100);
            Add<Label>(standpipePanel, "", "Total Building Area:", 10, 163, 190);
            standpipeTotslBuildingAreaTextBox = Add<TextBox>(standpipePanel, "standpipeTotslBuildingAreaTextBox", "", 210, 160, 100);
            Add<Label>(standpipePanel, "", "Standpipe Class:", 10, 193, 190);
            standpipeClassno1ComboBox = Combo(standpipePanel, "standpipeClassno1ComboBox", 210, 190, "Class I", "Class II", "Class III");
            Add<Label>(standpipePanel, "", "Standpipe Type:", 10, 223, 190);
            standpipeTypeno1ComboBox = Combo(standpipePanel, "standpipeTypeno1ComboBox", 210, 220, "Automatic Dry", "Automatic Wet", "Semiautomatic Dry", "Manual Dry", "Manual Wet");

            // Water supply page.
            var w = waterSupplyTabPage;
            staticLabel = Add<Label>(w, "staticLabel", "Static:", 10, 15, 100);
            staticTextBox = Add<TextBox>(w, "staticTextBox", "", 120, 12, 80);
            psi1Label = Add<Label>(w, "psi1Label", "PSI", 205, 15, 60);
            residualLabel = Add<Label>(w, "residualLabel", "Residual:", 10, 45, 100);
            residual11TextBox = Add<TextBox>(w, "residual11TextBox", "", 120, 42, 80);
            usgpm1Label = Add<Label>(w, "usgpm1Label", "USGPM @", 205, 45, 60);
            residual12TextBox = Add<TextBox>(w, "residual12TextBox", "", 270, 42, 80);
            psi2Label = Add<Label>(w, "psi2Label", "PSI", 355, 45, 40);
            residual2Label = Add<Label>(w, "residual2Label", "Residual:", 10, 75, 100);
            residual21TextBox = Add<TextBox>(w, "residual21TextBox", "", 120, 72, 80);
            usgpm2Label = Add<Label>(w, "usgpm2Label", "USGPM @", 205, 75, 60);
            residual22TextBox = Add<TextBox>(w, "residual22TextBox", "", 270, 72, 80);
            psi3Label = Add<Label>(w, "psi3Label", "PSI", 355, 75, 40);
            dateLabel = Add<Label>(w, "dateLabel", "Test Date:", 10, 105, 100);
            dateDayTextBox = Hint(w, "dateDayTextBox", "Day", 120, 102, dateTextBox_Enter, dateTextBox_Leave);
            dateMonthTextBox = Hint(w, "dateMonthTextBox", "Month", 205, 102, dateMonthTextBox_Enter, dateMonthTextBox_Leave);
            dateYearTextBox = Hint(w, "dateYearTextBox", "Year", 290, 102, dateYearTextBox_Enter, dateYearTextBox_Leave);
            label131 = Add<Label>(w, "label131", "Source:", 10, 135, 100);
            sourceTextBox = Add<TextBox>(w, "sourceTextBox", "", 120, 132, 330);
            locationLabel = Add<Label>(w, "locationLabel", "Location:", 10, 165, 100);
            streetLocationTextBox = Hint(w, "streetLocationTextBox", "Street", 120, 162, streetLocationTextBox_Enter, streetLocationTextBox_Leave);
            cityLocationTextBox = Hint(w, "cityLocationTextBox", "City", 205, 162, cityLocationTextBox_Enter, cityLocationTextBox_Leave);
            stateLocationTextBox = Hint(w, "stateLocationTextBox", "State", 290, 162, stateLocationTextBox_Enter, stateLocationTextBox_Leave);
            groupBox6 = Add<GroupBox>(w, "groupBox6", "Fire Pumps", 10, 195, 560, 115);
            puptypeLabel = Add<Label>(groupBox6, "puptypeLabel", "Pump Type:", 10, 24, 90);
            electricalCheckBox = Add<CheckBox>(groupBox6, "electricalCheckBox", "Electrical", 110, 22);
            dieselCheckBox = Add<CheckBox>(groupBox6, "dieselCheckBox", "Diesel", 240, 22);
            jockeyCheckBox = Add<CheckBox>(groupBox6, "jockeyCheckBox", "Jockey", 370, 22);
            mainpumpLabel = Add<Label>(groupBox6, "mainpumpLabel", "Main Pump:", 10, 54, 90);
            mainpump1TextBox = Add<TextBox>(groupBox6, "mainpump1TextBox", "", 110, 51, 80);
            usgpm3Label = Add<Label>(groupBox6, "usgpm3Label", "USGPM @", 195, 54, 60);
            mainpump2TextBox = Add<TextBox>(groupBox6, "mainpump2TextBox", "", 260, 51, 80);
            psi4Label = Add<Label>(groupBox6, "psi4Label", "PSI", 345, 54, 40);
            jockeypumpLabel = Add<Label>(groupBox6, "jockeypumpLabel", "Jockey Pump:", 10, 84, 90);
            jockeypump1TextBox = Add<TextBox>(groupBox6, "jockeypump1TextBox", "", 110, 81, 80);
            usgpm4Label = Add<Label>(groupBox6, "usgpm4Label", "USGPM @", 195, 84, 60);
            jockeypump2TextBox = Add<TextBox>(groupBox6, "jockeypump2TextBox", "", 260, 81, 80);
            psi5Label = Add<Label>(groupBox6, "psi5Label", "PSI", 345, 84, 40);
            notes1Label = Add<Label>(w, "notes1Label", "Notes:", 10, 325, 100);
            notes1TextBox = Add<TextBox>(w, "notes1TextBox", "", 120, 322, 450, 60);
            notes1TextBox.Multiline = true;

            // Materials page: sprinkler and standpipe piping and fitting tables, rows counted by their spinners.
            sprinklerMaterialButton = Add<Button>(MaterialsTabPage, "sprinklerMaterialButton", "Sprinkler", 12, 5, 100, 28);
            standpipeMaterialButton = Add<Button>(MaterialsTabPage, "standpipeMaterialButton", "Standpipe", 118, 5, 100, 28);
            sprinklerMaterialButton.Click += sprinklerMaterialButton_Click;
            standpipeMaterialButton.Click += standpipeMaterialButton_Click;
            sprinklerMaterialPanel = Add<Panel>(MaterialsTabPage, "sprinklerMaterialPanel", "", 4, 40, 610, 460);
            standpipeMaterialPanel = Add<Panel>(MaterialsTabPage, "standpipeMaterialPanel", "", 4, 40, 610, 460);
            standpipeMaterialPanel.Visible = false;
            systemPipingPanel = Table(sprinklerMaterialPanel, "systemPiping", "Sprinkler System Piping", 0, 6, out systemPipingLabel, out systemPipingTableNumeric, out systemPipingTable, systemPipingTableNumeric_ValueChanged);
            systemFittingPanel = Table(sprinklerMaterialPanel, "systemFitting", "Sprinkler System Fitting", 230, 4, out systemFittingLabel, out systemFittingTableNumeric, out systemFittingTable, systemFittingTableNumeric_ValueChanged);
            standpipePipingPanel = Table(standpipeMaterialPanel, "standpipePiping", "Standpipe System Piping", 0, 6, out standpipePipingLabel, out standpipePipingTableNumeric, out standpipePipingTable, standpipePipingTableNumeric_ValueChanged);
            standpipeFittingPanel = Table(standpipeMaterialPanel, "standpipeFitting", "Standpipe System Fitting", 230, 4, out standpipeFittingLabel, out standpipeFittingTableNumeric, out standpipeFittingTable, standpipeFittingTableNumeric_ValueChanged);

            // Extra notes page: items not in the contract.
            groupBox5 = Add<GroupBox>(extraTabPage, "groupBox5", "Items Not Included in This Contract", 10, 10, 580, 255);
            extra1CheckBox = Add<CheckBox>(groupBox5, "extra1CheckBox", "Electrical wiring of sprinkler/standpipe devices", 10, 25, 540);
            extra2CheckBox = Add<CheckBox>(groupBox5, "extra2CheckBox", "Painted piping", 10, 53, 540);
            extra8CheckBox = Add<CheckBox>(groupBox5, "extra8CheckBox", "Galvanized piping", 10, 81, 540);
            extra3CheckBox = Add<CheckBox>(groupBox5, "extra3CheckBox", "Incoming water supply", 10, 109, 540);
            extra4CheckBox = Add<CheckBox>(groupBox5, "extra4CheckBox", "Fire extinguishers other than in FHC", 10, 137, 540);
            extra5CheckBox = Add<CheckBox>(groupBox5, "extra5CheckBox", "Heat tracing and/or pipe insulation", 10, 165, 540);
            extra6CheckBox = Add<CheckBox>(groupBox5, "extra6CheckBox", "Fire wrapping", 10, 193, 540);
            extra7CheckBox = Add<CheckBox>(groupBox5, "extra7CheckBox", "Alterations to the existing system other than outlined on these drawings", 10, 221, 540);
            notes2Label = Add<Label>(extraTabPage, "notes2Label", "Extra Notes:", 10, 275, 200);
            extaNotesTextBox = Add<RichTextBox>(extraTabPage, "extaNotesTextBox", "", 10, 298, 580, 120);

            // Settings page: font, text heights, colour, unit presets, reset and the JSON file.
            var s = settingTabPage;
            fontstyleLabel = Add<Label>(s, "fontstyleLabel", "Font:", 10, 15, 150);
            fontstyleComboBox = Combo(s, "fontstyleComboBox", 170, 12);
            fontstyleComboBox.Width = 220;
            fontheight1Label = Add<Label>(s, "fontheight1Label", "Header1 Text Height:", 10, 45, 150);
            fontheight1TextBox = Add<TextBox>(s, "fontheight1TextBox", "1250", 170, 42, 80);
            fontheight2Label = Add<Label>(s, "fontheight2Label", "Header2 Text Height:", 10, 75, 150);
            fontheight2TextBox = Add<TextBox>(s, "fontheight2TextBox", "1000", 170, 72, 80);
            fontheight3Label = Add<Label>(s, "fontheight3Label", "Header3 Text Height:", 10, 105, 150);
            fontheight3TextBox = Add<TextBox>(s, "fontheight3TextBox", "750", 170, 102, 80);
            fontheight4Label = Add<Label>(s, "fontheight4Label", "Header4 Text Height:", 10, 135, 150);
            fontheight4TextBox = Add<TextBox>(s, "fontheight4TextBox", "500", 170, 132, 80);
            fontcolorLabel = Add<Label>(s, "fontcolorLabel", "Text Color:", 10, 165, 150);
            fontcolorPanel = Add<Panel>(s, "fontcolorPanel", "", 170, 162, 30, 22);
            fontcolorPanel.BorderStyle = BorderStyle.FixedSingle;
            fontcolorPanel.BackColor = colorDialog1.Color;
            colorpickerButton = Add<Button>(s, "colorpickerButton", "Pick...", 210, 160, 80, 26);
            colorpickerButton.Click += colorpickerButton_Click;
            label134 = Add<Label>(s, "label134", "Units:", 10, 198, 150);
            metricRadio = Add<RadioButton>(s, "metricRadio", "Metric", 170, 195, 90);
            metricRadio.Checked = true;
            imperialRadio = Add<RadioButton>(s, "imperialRadio", "Imperial", 270, 195, 90);
            metricRadio.CheckedChanged += metricRadio_CheckedChanged;
            imperialRadio.CheckedChanged += imperialRadio_CheckedChanged;
            resetValues = Add<Button>(s, "resetValues", "Reset", 10, 230, 100, 28);
            resetValues.Click += resetValues_Click;
            groupBox7 = Add<GroupBox>(s, "groupBox7", "Project File", 10, 268, 380, 60);
            newFileButton = Add<Button>(groupBox7, "newFileButton", "New", 10, 22, 100, 28);
            openFileButton = Add<Button>(groupBox7, "openFileButton", "Open", 135, 22, 100, 28);
            saveAsButton = Add<Button>(groupBox7, "saveAsButton", "Save As", 260, 22, 100, 28);
            newFileButton.Click += newFileButton_Click;
            openFileButton.Click += openFileButton_Click;
            saveAsButton.Click += saveAsButton_Click;
            hintBox = Add<GroupBox>(s, "hintBox", "Hint", 10, 338, 380, 60);
            hintBox.Enter += hintBox_Enter;
            label130 = Add<Label>(hintBox, "label130", "Insert saves every field to the JSON file of the project.", 10, 25, 360);

            Controls.Add(mainTabControl);
            Controls.Add(menuPanel);
            ResumeLayout(false);
        }

        private static T Add<T>(Control parent, string name, string text, int x, int y, int width = 120, int height = 0) where T : Control, new()
        {
            // Width defaults to 120 and height to 0. A zero height keeps the control's own default
            // height, as with the check boxes placed by x and y only.
            var c = new T { Name = name, Location = new Point(x, y), Width = width };
            // An empty text is passed for panels, tables and spinners, so their default Text is
            // left untouched.
            if (text != "") c.Text = text;
            if (height > 0) c.Height = height;
            parent.Controls.Add(c);
            return c;
        }

        private TabPage Page(string name, string text)
        {
            // AutoScroll lets content larger than the page scroll instead of being clipped.
            var page = new TabPage(text) { Name = name, AutoScroll = true };
            mainTabControl.TabPages.Add(page);
            return page;
        }

        private static ComboBox Combo(Control parent, string name, int x, int y, params string[] items)
        {
            var combo = Add<ComboBox>(parent, name, "", x, y, 140);
            // DropDownList allows only listed items to be chosen. A combo given no items, like the
            // font list here, stays empty until filled elsewhere.
            combo.DropDownStyle = ComboBoxStyle.DropDownList;
            combo.Items.AddRange(items);
            return combo;
        }

        /// <summary>A box that shows its hint in gray until it is entered (the Enter/Leave handlers swap it).</summary>
        private static TextBox Hint(Control parent, string name, string hint, int x, int y, System.EventHandler enter, System.EventHandler leave)
        {
            var box = Add<TextBox>(parent, name, hint, x, y, 80);
            box.ForeColor = Color.Gray;
            box.Enter += enter;
            box.Leave += leave;
            return box;
        }

        /// <summary>A hazard class row of the design criteria: its radio (enabled once it has areas) and its count of areas.</summary>
        private RadioButton Hazard(string name, string text, int row, out NumericUpDown count, System.EventHandler checkedChanged, System.EventHandler countChanged)
        {
            // Rows are spaced 30 pixels apart: row 3 puts the radio at y 115 and its spinner at
            // 113.
            var radio = Add<RadioButton>(SprinklerDesignCriteriaGroupBox, name, text, 10, 25 + 30 * row, 150);
            radio.Enabled = false;
            if (checkedChanged != null) radio.CheckedChanged += checkedChanged;
            // Row 0 gives "numericUpDown1", matching the field names. A Maximum of 3 matches the
            // three design areas per hazard panel.
            count = Add<NumericUpDown>(SprinklerDesignCriteriaGroupBox, "numericUpDown" + (row + 1), "", 170, 23 + 30 * row, 60);
            count.Maximum = 3;
            count.ValueChanged += countChanged;
            return radio;
        }

        /// <summary>Design area number no of a hazard panel: the areas it includes and free text for the notes.</summary>
        private static GroupBox DesignArea(Panel panel, string hazard, int no, out TextBox areaIncluded, out TextBox freeText)
        {
            panel.AutoScroll = true;
            // Area 3 sits at y 575, below the 293-pixel panel, which is why the panel scrolls. The
            // name, such as "lightHazardno2", is the prefix AreaFactors uses for its control
            // names.
            var group = Add<GroupBox>(panel, hazard + "no" + no, "Design Area No." + no, 0, 5 + 285 * (no - 1), 285, 280);
            group.TabIndex = no;
            Add<Label>(group, "", "Areas Included:", 10, 20, 260);
            areaIncluded = Add<TextBox>(group, hazard + "AreaIncludeno" + no + "TextBox", "", 10, 40, 265, 40);
            areaIncluded.Multiline = true;
            Add<Label>(group, "", "Notes:", 10, 210, 260);
            freeText = Add<TextBox>(group, hazard + "no" + no + "reachTextBox", "", 10, 230, 265, 40);
            freeText.Multiline = true;
            return group;
        }

        /// <summary>The design area reduction or increase of a hazard's design area: percent, reason and resulting area.</summary>
        private static void AreaFactors(GroupBox group, out RadioButton reduction, out RadioButton increase, out TextBox percent, out ComboBox appliedFor, out TextBox result)
        {
            // The pair box holds the two radios so they are exclusive only with each other.
            var pair = Add<GroupBox>(group, "", "", 10, 82, 265, 40);
            reduction = Add<RadioButton>(pair, group.Name + "1Radio", "Reduction", 10, 12, 110);
            increase = Add<RadioButton>(pair, group.Name + "2Radio", "Increase", 130, 12, 110);
            Add<Label>(group, "", "Percent (%):", 10, 130, 100);
            percent = Add<TextBox>(group, group.Name + "percentTextBox", "", 120, 127, 60);
            Add<Label>(group, "", "Applied for:", 10, 158, 100);
            appliedFor = Combo(group, group.Name + "appiedComboBox", 120, 155, "Quick Response Sprinklers", "Dry Pipe System", "Double Interlock Preaction System", "Sloped Ceiling");
            appliedFor.Width = 155;
            Add<Label>(group, "", "Resulting Area:", 10, 186, 100);
            result = Add<TextBox>(group, group.Name + "resultTextBox", "", 120, 183, 60);
        }

        /// <summary>A materials table: its caption, the spinner of its rows and the table with the header row only.</summary>
        private static Panel Table(Panel parent, string name, string caption, int y, int columns, out Label label, out NumericUpDown rows, out TableLayoutPanel table, System.EventHandler rowsChanged)
        {
            // Sibling tables sit at y 0 and 230, below each 220-pixel panel.
            var panel = Add<Panel>(parent, name + "Panel", "", 0, y, 600, 220);
            panel.AutoScroll = true;
            label = Add<Label>(panel, name + "Label", caption, 5, 8, 180);
            rows = Add<NumericUpDown>(panel, name + "TableNumeric", "", 190, 5, 60);
            // The spinner allows at most 9 rows.
            rows.Maximum = 9;
            rows.ValueChanged += rowsChanged;
            table = Add<TableLayoutPanel>(panel, name + "Table", "", 5, 35, 576, 30);
            table.ColumnCount = columns;
            table.RowCount = 1;
            table.CellBorderStyle = TableLayoutPanelCellBorderStyle.Single;
            // With 6 columns, each gets 100/6 ≈ 16.7 percent of the width. With 4 columns, each
            // gets 25 percent.
            for (int i = 0; i < columns; i++) table.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100f / columns));
            table.RowStyles.Add(new RowStyle(SizeType.Percent, 100));
            return panel;
        }
    }
}
