using ExeLoader.Enums;
using CategoryNumber = SprinklerVELRIVIO.Enums.CategoryNumber;
using ExeLoader.Properties;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace ExeLoader
{
    public partial class OccupancyForm : Form
    {
        /// <summary>
        /// Shared state that nearly every handler and helper here reads or writes: standard,
        /// edition, orientation, sprinkler type, category and occupancy. Helpers such as
        /// OccupancyNoteDictionary and the panel fillers read it at call time, so its fields must
        /// describe the tab being built before they run.
        /// </summary>
        public FormResult FormResults = new FormResult();
        private TabPage _currentTabPage = new TabPage();
        /// <summary>
        /// Every occupancy name of the current standard, sorted. FillOccupancyList rebuilds it, and
        /// the search uses it to refill the list box.
        /// </summary>
        List<string> _allCategory = new List<string>();

        /// <summary>
        /// Occupancy names checked so far, kept per standard and edition, so switching standard or
        /// edition and then switching back restores the earlier checks.
        /// </summary>
        private List<string> _checkIndicesNFPA13_2013 = new List<string>();
        private List<string> _checkIndicesNFPA13R_2013 = new List<string>();
        private List<string> _checkIndicesNFPA13D_2013 = new List<string>();
        private List<string> _checkIndicesNFPA13_2016 = new List<string>();
        private List<string> _checkIndicesNFPA13R_2016 = new List<string>();
        private List<string> _checkIndicesNFPA13D_2016 = new List<string>();
        /// <summary>
        /// Holds a reference to one of the six lists above, not a copy, so Add and Remove on it
        /// change that stored list. The search re-checks the names it finds here.
        /// </summary>
        private List<string> _currntCheckedItems = new List<string>();
        private PlaceHolderTextBox searchTextBox = new PlaceHolderTextBox();
        /// <summary>
        /// While false, occupancyCheckedLBox_ItemCheck returns at once, so checks made by code
        /// while the list is refilled neither open tabs nor close them. Each place that clears the
        /// flag sets it back to true afterwards.
        /// </summary>
        private bool _itemCheck = true;
        /// <summary>
        /// Text the note box held when editing began. Cancel writes it back.
        /// </summary>
        private string noteText = "";
        public OccupancyForm()
        {
            InitializeComponent();
            MakeRadioButtEvents();
            MakeSearchTextBox();
            searchTextBox.PlaceHolderText = "Search Occupancy";
            // Requests the list's width and a quarter of its height: 276 / 4 = 69 with the
            // designer size. The next line reads back the height the box actually has and places
            // the box 5 pixels above the list.
            searchTextBox.Size = new Size(occupancyCheckedLBox.Width, occupancyCheckedLBox.Height / 4);
            searchTextBox.Location = new Point(occupancyCheckedLBox.Location.X, occupancyCheckedLBox.Location.Y - searchTextBox.Height - 5);
            searchTextBox.TextChanged += SearchTextBox_TextChanged;
            panelListBox.Controls.Add(searchTextBox);
            // Lets the form's KeyDown handler see keys before the focused control does, so Escape
            // closes the form whichever control has focus.
            KeyPreview = true;
        }
        /// <summary>
        /// Adds the edition drop-down beside the Edition label in the standard group.
        /// OccupancyForm_Load calls it after the radio buttons are set, so the selection made here
        /// loads the list for the standard already chosen.
        /// </summary>
        private void MakeEditionComboBox()
        {
            ComboBox editionComboBox = new ComboBox();
            editionComboBox.DropDownHeight = 300;
            editionComboBox.ForeColor = Color.White;
            editionComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            editionComboBox.Font = new Font("Arial", 10, FontStyle.Bold);
            editionComboBox.Location = new Point(lblEdition.Location.X + lblEdition.Width + 5, lblEdition.Location.Y + editionComboBox.Height/2 - lblEdition.Height/2);
            editionComboBox.FlatStyle = FlatStyle.Flat;
            editionComboBox.BackColor = Color.FromArgb(21, 87, 138);
            FillEditionComboBox(editionComboBox);
            editionComboBox.SelectedIndexChanged += FlatComboBox_SelectedIndexChanged;
            // The handler is attached before SelectedIndex is set, so choosing index 0 runs
            // FlatComboBox_SelectedIndexChanged once, with "2013" selected.
            editionComboBox.SelectedIndex = 0;
            // The box is disabled after that first selection, so the user cannot change the
            // edition through it.
            editionComboBox.Enabled = false;
            standarGrBox.Controls.Add(editionComboBox);
        }
        /// <summary>
        /// Has no body. The constructor configures the search box right after calling this.
        /// </summary>
        private void MakeSearchTextBox()
        {

        }
        /// <summary>
        /// Filters the list box to the names that contain the typed text, ignoring case. Names
        /// found in _currntCheckedItems are checked again as they are added back.
        /// </summary>
        private void SearchTextBox_TextChanged(object sender, EventArgs e)
        {
            string searchWord = ((TextBox)sender).Text;

            List<string> filteredCategory = new List<string>();
            // Adding items and calling SetItemChecked raise ItemCheck. Clearing the flag keeps
            // those events from toggling tabs.
            _itemCheck = false;
            foreach (string category in _allCategory)
            {
                // The empty-text test stops "" from matching every name here. The second branch
                // below handles that case by showing all of _allCategory.
                if (category.ToLower().Contains(searchWord.ToLower()) && searchWord != "")
                {
                    filteredCategory.Add(category);
                }
            }

            if (filteredCategory.Count > 0)
            {
                occupancyCheckedLBox.Items.Clear();
                foreach (string category in filteredCategory)
                {
                    occupancyCheckedLBox.Items.Add(category);
                    if (_currntCheckedItems.Contains(category))
                    {
                        // The item just added is the last one, so Count - 1 is its index.
                        occupancyCheckedLBox.SetItemChecked(occupancyCheckedLBox.Items.Count - 1, true);
                    }
                }
            }
            else if (searchWord == "")
            {
                occupancyCheckedLBox.Items.Clear();
                foreach (string category in _allCategory)
                {
                    occupancyCheckedLBox.Items.Add(category);
                    if (_currntCheckedItems.Contains(category))
                    {
                        occupancyCheckedLBox.SetItemChecked(occupancyCheckedLBox.Items.Count - 1, true);
                    }
                }
            }
            else if(searchWord != "Search Occupancy")
            {
                // Reached when no name matches, so the list is emptied. If the text equals the
                // placeholder string "Search Occupancy", the list is left unchanged instead.
                occupancyCheckedLBox.Items.Clear();
            }

            _itemCheck = true;
        }
        /// <summary>
        /// Adds panelNumber sprinkler-type panels to the tab whose text is tabPageName. Returns that
        /// tab and the last panel added. The returned title panel is a
        /// new panel that is never added to any control. If no tab matches, a new unattached tab
        /// and panel are returned.
        /// </summary>
        private (TabPage newTabPage, Panel newPanel, Panel titlePanel) MakePanelinTabpage
        (
            string tabPageName,
            int panelNumber
        )
        {
            // Panels start 2.5% of the tab control's width from the left and 10 pixels down; with
            // the designer width, 1050 * 0.025 = 26.25 rounds to 26.
            Point point = new Point(Convert.ToInt32(tabControl1.Width * 0.025), 10);
            int borderwidth = 4;
            TabPage tabPage = new TabPage();
            Panel newPanel = new Panel();
            Panel titlePanel = new Panel();

            foreach (TabPage t in tabControl1.TabPages)
            {
                if (t.Text == tabPageName)
                {
                    tabPage = t;
                    for (int i = 0; i < panelNumber; i++)
                    {
                        Panel panel = new Panel();
                        // InputInfoIntoTabPage matches this "<tab text> panel<i>" name to choose
                        // each panel's sprinkler type.
                        panel.Name = $"{tabPageName} panel{i}";
                        // Each panel is 30% of the tab's width and 70% of the tab control's
                        // height. With the designer height, 698 * 0.7 = 488.6, which rounds to
                        // 489.
                        panel.Size = new Size(Convert.ToInt32(t.Width * 0.3), Convert.ToInt32(tabControl1.Height * 0.7));
                        // Overwritten on each pass, so the caller receives the last panel. Later
                        // code uses only its height, to place the boxes below the panels.
                        newPanel = panel;
                        panel.BackColor = Color.White;
                        panel.Location = point;
                        panel.Paint += Panel_Paint;
                        panel.BorderStyle = BorderStyle.FixedSingle;
                        t.Controls.Add(panel);
                        // Steps right by one panel width plus a gap of 2.5% of the tab's width.
                        // For a tab 1000 wide, three panels start at x = 26, 351 and 676.
                        point.X += panel.Size.Width + Convert.ToInt32(t.Width * 0.025);

                        // The border width 4 is passed as DesignInsidePanel's picture-box count,
                        // which produces three picture boxes.
                        DesignInsidePanel(panel, borderwidth);
                    }
                }
            }
            return (tabPage, newPanel, titlePanel);
        }
        /// <summary>
        /// Draws a 4-pixel solid SteelBlue border inside a sprinkler panel's client area each time
        /// the panel repaints.
        /// </summary>
        private void Panel_Paint(object sender, PaintEventArgs e)
        {
            var panel = sender as Panel;
            var color = Color.SteelBlue;
            var buttonbStyle = ButtonBorderStyle.Solid;
            var borderWidth = 4;
            ControlPaint.DrawBorder(e.Graphics, panel.ClientRectangle,
                color, borderWidth, buttonbStyle, // left
                color, borderWidth, buttonbStyle, // top
                color, borderWidth, buttonbStyle, // right
                color, borderWidth, buttonbStyle);// bottom
        }
        /// <summary>
        /// Adds a 60-pixel title strip holding label Title0 across the panel's top, then rows of
        /// picture boxes, each with a label, below it.
        /// </summary>
        private Panel DesignInsidePanel(Panel panel, int picBoxNumber)
        {
            Point point = new Point(10, 70);

            Panel titlePanel = new Panel();
            titlePanel.Size = new Size(panel.Size.Width, 60);
            titlePanel.BackColor = Color.FromArgb(21, 87, 138);
            panel.Controls.Add(titlePanel);

            Label titleLabel = new Label();
            titleLabel.Text = "Title 0";
            titleLabel.Name = "Title0";
            titleLabel.AutoSize = true;
            titleLabel.Font = new Font("Arial", 11, FontStyle.Bold);
            titleLabel.ForeColor = Color.White;
            // Centers the label using its size at this moment, before it is placed in a parent.
            titleLabel.Location = new Point(titlePanel.Width / 2 - titleLabel.Width / 2, titlePanel.Size.Height / 2 - titleLabel.Height / 2);
            titlePanel.Controls.Add(titleLabel);

            // The loop starts at 1, so a count of 4 creates picBox1 to picBox3 and labels Title1
            // to Title3. InsertPictureIntoPictureBoxes and the title fillers find the controls by
            // these names.
            for (int i = 1; i < picBoxNumber; i++)
            {
                // Design picture box
                PictureBox picBox = new PictureBox();
                picBox.Size = new Size(60, 60);
                picBox.Location = point;
                picBox.BackColor = Color.White;
                picBox.Name = "picBox" + i.ToString();
                panel.Controls.Add(picBox);

                // Design label
                Label label = new Label();
                label.Location = new Point(point.X + picBox.Width + 5, point.Y);
                label.Text = "Title " + i.ToString();
                label.Name = "Title" + i.ToString();
                label.AutoSize = true;
                label.Font = new Font("Arial", 10, FontStyle.Bold);
                label.ForeColor = Color.FromArgb(21, 87, 138);
                panel.Controls.Add(label);

                // Each row sits 110 pixels below the previous one, so boxes are at y = 70, 180 and
                // 290. Their labels sit at x = 75, which is 5 pixels to the right of the 60-pixel
                // box.
                point.Y += picBox.Size.Height + 50;
            }
            return titlePanel;
        }
        /// <summary>
        /// Attaches the orientation handler to each radio button in the orientation group and the
        /// standard handler to each radio button in the standard group. Other control types in the
        /// groups, such as the Edition label, are skipped.
        /// </summary>
        private void MakeRadioButtEvents()
        {
            foreach (Control c in grBoxSprinklerOrientation.Controls)
            {
                RadioButton radioButton = c as RadioButton;
                if (radioButton != null)
                {
                    radioButton.CheckedChanged += RdButtOrientation_CheckedChanged;
                }
            }
            foreach (Control c in standarGrBox.Controls)
            {
                RadioButton radioButton = c as RadioButton;
                if (radioButton != null)
                {
                    radioButton.CheckedChanged += RdButtStandard_CheckedChanged;
                }
            }
        }
        /// <summary>
        /// Runs for both buttons in a change. The button being checked reloads the list for its
        /// standard, and the button being unchecked saves the list's current checks.
        /// </summary>
        private void RdButtStandard_CheckedChanged(object sender, EventArgs e)
        {
            // Clearing the search first refills the list with every name of the standard on show.
            // This way updateLists below sees all of the names, not a filtered subset.
            searchTextBox.Text = "";
            searchTextBox.PlaceHolderText = "Search Occupancy";
            RadioButton currentButton = (RadioButton)sender;
            if (currentButton.Checked)
            {
                // Standard and edition together pick one of the six stored lists. The list is
                // loaded before its saved names are checked again, because
                // CheckPreviousCheckedOccupancy needs those names to be present. If the edition is
                // neither 2013 nor 2016, nothing happens.
                if (FormResults.Edition == Edition.Year2013)
                {
                    switch (currentButton.Text)
                    {
                        case "NFPA 13":
                            _currntCheckedItems = _checkIndicesNFPA13_2013;
                            FormResults.NFPACode = NFPACode.NFPA13;
                            FillOccupancyList(NFPACode.NFPA13);
                            CheckPreviousCheckedOccupancy(_checkIndicesNFPA13_2013);
                            break;
                        case "NFPA 13R":
                            _currntCheckedItems = _checkIndicesNFPA13R_2013;
                            FormResults.NFPACode = NFPACode.NFPA13R;
                            FillOccupancyList(NFPACode.NFPA13R);
                            CheckPreviousCheckedOccupancy(_checkIndicesNFPA13R_2013);
                            break;
                        case "NFPA 13D":
                            _currntCheckedItems = _checkIndicesNFPA13D_2013;
                            FormResults.NFPACode = NFPACode.NFPA13D;
                            FillOccupancyList(NFPACode.NFPA13D);
                            CheckPreviousCheckedOccupancy(_checkIndicesNFPA13D_2013);
                            break;
                    }
                }
                else if (FormResults.Edition == Edition.Year2016)
                {
                    switch (currentButton.Text)
                    {
                        case "NFPA 13":
                            _currntCheckedItems = _checkIndicesNFPA13_2016;
                            FormResults.NFPACode = NFPACode.NFPA13;
                            FillOccupancyList(NFPACode.NFPA13);
                            CheckPreviousCheckedOccupancy(_checkIndicesNFPA13_2016);
                            break;
                        case "NFPA 13R":
                            _currntCheckedItems = _checkIndicesNFPA13R_2016;
                            FormResults.NFPACode = NFPACode.NFPA13R;
                            FillOccupancyList(NFPACode.NFPA13R);
                            CheckPreviousCheckedOccupancy(_checkIndicesNFPA13R_2016);
                            break;
                        case "NFPA 13D":
                            _currntCheckedItems = _checkIndicesNFPA13D_2016;
                            FormResults.NFPACode = NFPACode.NFPA13D;
                            FillOccupancyList(NFPACode.NFPA13D);
                            CheckPreviousCheckedOccupancy(_checkIndicesNFPA13D_2016);
                            break;
                    }
                }
            }
            else
            {
                // Relies on FormResults.NFPACode and the list box still holding the previous
                // standard when the deselected button reports, because only the checked branch
                // changes them.
                updateLists();
            }
        }
        /// <summary>
        /// Replaces the shown items of the stored list for the current standard and edition with
        /// the list box's checked items, then points _currntCheckedItems at it. Checks of items
        /// that a search hides are kept.
        /// </summary>
        private void updateLists()
        {
            if (FormResults.Edition == Edition.Year2013)
            {
                switch (FormResults.NFPACode)
                {
                    case NFPACode.NFPA13:
                        // Example: the stored list is {A, B}, the list box shows B and C, and only
                        // C is checked. B is removed and C is added, giving {A, C}; A survives
                        // because the search hides it.
                        _checkIndicesNFPA13_2013.RemoveAll(occupancyCheckedLBox.Items.Contains);
                        foreach (var item in occupancyCheckedLBox.CheckedItems)
                        {
                            _checkIndicesNFPA13_2013.Add(item.ToString());
                        }
                        _currntCheckedItems = _checkIndicesNFPA13_2013;
                        break;
                    case NFPACode.NFPA13R:
                        _checkIndicesNFPA13R_2013.RemoveAll(occupancyCheckedLBox.Items.Contains);
                        foreach (var item in occupancyCheckedLBox.CheckedItems)
                        {
                            _checkIndicesNFPA13R_2013.Add(item.ToString());
                        }
                        _currntCheckedItems = _checkIndicesNFPA13R_2013;
                        break;
                    case NFPACode.NFPA13D:
                        _checkIndicesNFPA13D_2013.RemoveAll(occupancyCheckedLBox.Items.Contains);
                        foreach (var item in occupancyCheckedLBox.CheckedItems)
                        {
                            _checkIndicesNFPA13D_2013.Add(item.ToString());
                        }
                        _currntCheckedItems = _checkIndicesNFPA13D_2013;
                        break;
                }
            }
            else if (FormResults.Edition == Edition.Year2016)
            {
                switch (FormResults.NFPACode)
                {
                    case NFPACode.NFPA13:
                        _checkIndicesNFPA13_2016.RemoveAll(occupancyCheckedLBox.Items.Contains);
                        foreach (var item in occupancyCheckedLBox.CheckedItems)
                        {
                            _checkIndicesNFPA13_2016.Add(item.ToString());
                        }
                        _currntCheckedItems = _checkIndicesNFPA13_2016;
                        break;
                    case NFPACode.NFPA13R:
                        _checkIndicesNFPA13R_2016.RemoveAll(occupancyCheckedLBox.Items.Contains);
                        foreach (var item in occupancyCheckedLBox.CheckedItems)
                        {
                            _checkIndicesNFPA13R_2016.Add(item.ToString());
                        }
                        _currntCheckedItems = _checkIndicesNFPA13R_2016;
                        break;
                    case NFPACode.NFPA13D:
                        _checkIndicesNFPA13D_2016.RemoveAll(occupancyCheckedLBox.Items.Contains);
                        foreach (var item in occupancyCheckedLBox.CheckedItems)
                        {
                            _checkIndicesNFPA13D_2016.Add(item.ToString());
                        }
                        _currntCheckedItems = _checkIndicesNFPA13D_2016;
                        break;
                }
            }
        }
        /// <summary>
        /// Every stored name must be in the list box. IndexOf returns -1 for a missing name, and
        /// SetItemChecked does not accept -1.
        /// </summary>
        private void CheckPreviousCheckedOccupancy(List<string> occupancyIndex)
        {
            // A copy of the names is walked, so the loop does not depend on the stored list
            // staying unchanged while items are checked.
            List<string> tpm = new List<string>();
            foreach (var i in occupancyIndex)
            {
                tpm.Add(i);
            }
            // With the flag cleared, the checks below neither open tabs nor change the stored
            // lists through occupancyCheckedLBox_ItemCheck.
            _itemCheck = false;
            foreach (var item in tpm)
            {
                string itemName = item.ToString();
                int itemIndex = occupancyCheckedLBox.Items.IndexOf(itemName);
                occupancyCheckedLBox.SetItemChecked(itemIndex, true);
            }
            _itemCheck = true;
        }
        /// <summary>
        /// Acts only for the button that becomes checked; the button being unchecked is ignored.
        /// </summary>
        private void RdButtOrientation_CheckedChanged(object sender, EventArgs e)
        {
            RadioButton currentButton = (RadioButton)sender;
            if (currentButton.Checked)
            {
                // Every tab's contents are removed first, because CreateTabpageComponent adds its
                // controls to a tab without clearing it.
                DeletePreviousSubtitle();
                // Each tab is rebuilt under its own standard and edition; the shown ones come back after.
                var current = (FormResults.NFPACode, FormResults.Edition);

                switch (currentButton.Text)
                {
                    case "Upright / Pendent":
                        // Set before the rebuild so the rebuilt tabs read the new orientation from
                        // FormResults, including the pictures chosen by
                        // InsertPictureIntoPictureBoxes.
                        FormResults.SprinklerOrientation = SprinklerOrientation.Upright;
                        _currentTabPage = tabControl1.SelectedTab;
                        foreach (TabPage t in tabControl1.TabPages)
                        {
                            (FormResults.NFPACode, FormResults.Edition) = ((NFPACode, Edition))t.Tag;
                            // Passes the tab text. CreateTabpageComponent uses it to find the tab
                            // in MakePanelinTabpage, and cuts it at its last hyphen to get the
                            // occupancy.
                            CreateTabpageComponent(t.Text);
                        }
                        (FormResults.NFPACode, FormResults.Edition) = current;
                        break;
                    case "Sidewall":
                        FormResults.SprinklerOrientation = SprinklerOrientation.Sidewall;
                        _currentTabPage = tabControl1.SelectedTab;
                        foreach (TabPage t in tabControl1.TabPages)
                        {
                            (FormResults.NFPACode, FormResults.Edition) = ((NFPACode, Edition))t.Tag;
                            CreateTabpageComponent(t.Text);
                        }
                        (FormResults.NFPACode, FormResults.Edition) = current;
                        break;
                }
            }
        }
        /// <summary>
        /// These item texts are the strings FlatComboBox_SelectedIndexChanged switches on, so the
        /// two must match exactly.
        /// </summary>
        private void FillEditionComboBox(ComboBox comboBox)
        {
            comboBox.Items.Add("2013");
            comboBox.Items.Add("2016");
        }
        /// <summary>
        /// The order matters. The standard and orientation buttons are checked first, then the
        /// edition box is built, and its initial selection fills the list. The tab control stays
        /// hidden until the first tab exists.
        /// </summary>
        private void OccupancyForm_Load(object sender, EventArgs e)
        {
            tabControl1.Visible = false;
            rdButtonNFPA13.Checked = true;
            rdButtUpright.Checked = true;
            this.MakeEditionComboBox();
        }
        /// <summary>
        /// Saves the checks under the edition being left, then reloads the list and checks again
        /// the names stored for the selected edition.
        /// </summary>
        private void FlatComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Clearing the search refills the full list before its checks are saved.
            searchTextBox.Text = "";
            searchTextBox.PlaceHolderText = "Search Occupancy";
            ComboBox comboBox = sender as ComboBox;
            switch (FormResults.NFPACode)
            {
                case NFPACode.NFPA13:
                    {
                        switch (FormResults.Edition)
                        {
                            case Edition.Year2013:
                                // FormResults.Edition still holds the old edition here.
                                // _currntCheckedItems is pointed at the other edition's list,
                                // which is the one being switched to when moving between 2013 and
                                // 2016. Checked names are added to the old edition's list only if
                                // they are not already there, and stored names stay even if they
                                // are now unchecked.
                                _currntCheckedItems = _checkIndicesNFPA13_2016;
                                foreach (var item in occupancyCheckedLBox.CheckedItems)
                                {
                                    if (!_checkIndicesNFPA13_2013.Contains(item.ToString()))
                                        _checkIndicesNFPA13_2013.Add(item.ToString());
                                }
                                break;
                            case Edition.Year2016:
                                _currntCheckedItems = _checkIndicesNFPA13_2013;
                                foreach (var item in occupancyCheckedLBox.CheckedItems)
                                {
                                    if (!_checkIndicesNFPA13_2016.Contains(item.ToString()))
                                        _checkIndicesNFPA13_2016.Add(item.ToString());
                                }
                                break;
                        }
                        // The list is refilled before FormResults.Edition changes and before the
                        // stored names are checked again, because that step needs the names to be
                        // in the list.
                        FillOccupancyList(NFPACode.NFPA13);
                        string selectedItem = comboBox.SelectedItem as string;
                        switch (selectedItem)
                        {
                            case "2013":
                                FormResults.Edition = Edition.Year2013;
                                _currentTabPage = tabControl1.SelectedTab;
                                CheckPreviousCheckedOccupancy(_checkIndicesNFPA13_2013);
                                break;
                            case "2016":
                                FormResults.Edition = Edition.Year2016;
                                _currentTabPage = tabControl1.SelectedTab;
                                CheckPreviousCheckedOccupancy(_checkIndicesNFPA13_2016);
                                break;
                        }
                        break;
                    }
                // Same steps as the NFPA 13 branch, using the NFPA 13R lists.
                case NFPACode.NFPA13R:
                    {
                        switch (FormResults.Edition)
                        {
                            case Edition.Year2013:
                                _currntCheckedItems = _checkIndicesNFPA13R_2016;
                                foreach (var item in occupancyCheckedLBox.CheckedItems)
                                {
                                    if (!_checkIndicesNFPA13R_2013.Contains(item.ToString()))
                                        _checkIndicesNFPA13R_2013.Add(item.ToString());
                                }
                                break;
                            case Edition.Year2016:
                                _currntCheckedItems = _checkIndicesNFPA13R_2013;
                                foreach (var item in occupancyCheckedLBox.CheckedItems)
                                {
                                    if (!_checkIndicesNFPA13R_2016.Contains(item.ToString()))
                                        _checkIndicesNFPA13R_2016.Add(item.ToString());
                                }
                                break;
                        }
                        FillOccupancyList(NFPACode.NFPA13R);
                        string selectedItem = comboBox.SelectedItem as string;
                        switch (selectedItem)
                        {
                            case "2013":
                                FormResults.Edition = Edition.Year2013;
                                _currentTabPage = tabControl1.SelectedTab;
                                CheckPreviousCheckedOccupancy(_checkIndicesNFPA13R_2013);
                                break;
                            case "2016":
                                FormResults.Edition = Edition.Year2016;
                                _currentTabPage = tabControl1.SelectedTab;
                                CheckPreviousCheckedOccupancy(_checkIndicesNFPA13R_2016);
                                break;
                        }
                        break;
                    }
                // Same steps as the NFPA 13 branch, using the NFPA 13D lists.
                case NFPACode.NFPA13D:
                    {
                        switch (FormResults.Edition)
                        {
                            case Edition.Year2013:
                                _currntCheckedItems = _checkIndicesNFPA13D_2016;
                                foreach (var item in occupancyCheckedLBox.CheckedItems)
                                {
                                    if (!_checkIndicesNFPA13D_2013.Contains(item.ToString()))
                                        _checkIndicesNFPA13D_2013.Add(item.ToString());
                                }
                                break;
                            case Edition.Year2016:
                                _currntCheckedItems = _checkIndicesNFPA13D_2013;
                                foreach (var item in occupancyCheckedLBox.CheckedItems)
                                {
                                    if (!_checkIndicesNFPA13D_2016.Contains(item.ToString()))
                                        _checkIndicesNFPA13D_2016.Add(item.ToString());
                                }
                                break;
                        }
                        FillOccupancyList(NFPACode.NFPA13D);
                        string selectedItem = comboBox.SelectedItem as string;
                        switch (selectedItem)
                        {
                            case "2013":
                                FormResults.Edition = Edition.Year2013;
                                _currentTabPage = tabControl1.SelectedTab;
                                CheckPreviousCheckedOccupancy(_checkIndicesNFPA13D_2013);
                                break;
                            case "2016":
                                FormResults.Edition = Edition.Year2016;
                                _currentTabPage = tabControl1.SelectedTab;
                                CheckPreviousCheckedOccupancy(_checkIndicesNFPA13D_2016);
                                break;
                        }
                        break;
                    }
            }
        }
        /// <summary>
        /// Rebuilds _allCategory from the category arrays of the given standard: four arrays for
        /// NFPA 13 and five each for 13R and 13D. It sorts the names and shows them unchecked. The
        /// edition plays no part, so both editions show the same names, which lets stored names be
        /// checked again after an edition switch.
        /// </summary>
        private void FillOccupancyList(NFPACode nFPACode)
        {
            // Clearing the list is guarded in the same way as the other list changes made by code.
            _itemCheck = false;
            occupancyCheckedLBox.Items.Clear();
            _itemCheck = true;
            _allCategory.Clear();
            switch (nFPACode)
            {
                case NFPACode.NFPA13:
                    _allCategory.AddRange(OccupancyCategoriesNFPA13.Category1);
                    _allCategory.AddRange(OccupancyCategoriesNFPA13.Category2);
                    _allCategory.AddRange(OccupancyCategoriesNFPA13.Category3);
                    _allCategory.AddRange(OccupancyCategoriesNFPA13.Category4);
                    break;
                case NFPACode.NFPA13R:
                    _allCategory.AddRange(OccupancyCategoriesNFPA13R.Category1);
                    _allCategory.AddRange(OccupancyCategoriesNFPA13R.Category2);
                    _allCategory.AddRange(OccupancyCategoriesNFPA13R.Category3);
                    _allCategory.AddRange(OccupancyCategoriesNFPA13R.Category4);
                    _allCategory.AddRange(OccupancyCategoriesNFPA13R.Category5);
                    break;
                case NFPACode.NFPA13D:
                    _allCategory.AddRange(OccupancyCategoriesNFPA13D.Category1);
                    _allCategory.AddRange(OccupancyCategoriesNFPA13D.Category2);
                    _allCategory.AddRange(OccupancyCategoriesNFPA13D.Category3);
                    _allCategory.AddRange(OccupancyCategoriesNFPA13D.Category4);
                    _allCategory.AddRange(OccupancyCategoriesNFPA13D.Category5);
                    break;
            }
            // Uses the default string sort, so the shown order is alphabetical rather than grouped
            // by category.
            _allCategory.Sort();
            foreach (var item in _allCategory)
            {
                occupancyCheckedLBox.Items.Add(item);
            }
        }
        /// <summary>
        /// Toggles the occupancy's tab: it opens a tab if none has this name and closes the tab
        /// otherwise, then records the change in the stored list in use. ItemCheck fires before the
        /// new state is applied, so CheckedItems does not yet include this change.
        /// </summary>
        private void occupancyCheckedLBox_ItemCheck(object sender, ItemCheckEventArgs e)
        {
            if (!_itemCheck)
                return;

            int itemIndex = e.Index;
            string itemText = occupancyCheckedLBox.Items[itemIndex].ToString();
            var checkState = e.NewValue;

            // Set from the clicked item. CreateTabpageComponent sets it again from the tab name.
            FormResults.Occupancy = itemText;
            // Stays empty if the edition is neither 2013 nor 2016.
            string edition = "";
            switch (FormResults.NFPACode)
            {
                case NFPACode.NFPA13:
                    switch (FormResults.Edition)
                    {
                        case Edition.Year2013:
                            edition = "NFPA 13 (2013)";
                            break;
                        case Edition.Year2016:
                            edition = "NFPA 13 (2016)";
                            break;
                    }
                    break;
                case NFPACode.NFPA13D:
                    switch (FormResults.Edition)
                    {
                        case Edition.Year2013:
                            edition = "NFPA 13D (2013)";
                            break;
                        case Edition.Year2016:
                            edition = "NFPA 13D (2016)";
                            break;
                    }
                    break;
                case NFPACode.NFPA13R:
                    switch (FormResults.Edition)
                    {
                        case Edition.Year2013:
                            edition = "NFPA 13R (2013)";
                            break;
                        case Edition.Year2016:
                            edition = "NFPA 13R (2016)";
                            break;
                    }
                    break;
            }

            // TabPage Name
            string currentTabName = itemText + "- " + edition;
            // Create the tab
            (bool tabPageExisits, var newTabPage) = this.TabPageExists(currentTabName);

            // Example: item "A" under NFPA 13R 2016 gives the tab name "A- NFPA 13R (2016)". The
            // edition labels contain no hyphen, so the last hyphen in a tab name is this separator
            // even for a name such as "A-B". An existing tab means this click unchecks the item;
            // the test looks at whether the tab exists, not at e.NewValue.
            if (tabPageExisits)
            {
                tabControl1.Controls.Remove(newTabPage);
            }
            else
            {
                TabPage tabPage = new TabPage();
                tabPage.BackColor = Color.White;
                tabPage.ForeColor = Color.SteelBlue;
                tabPage.Font = new Font("Arial", 10, FontStyle.Bold);
                tabPage.Text = currentTabName;
                // Tag keeps the tab's own standard and edition. The orientation and save handlers
                // unbox it with the exact (NFPACode, Edition) tuple type.
                tabPage.Tag = (FormResults.NFPACode, FormResults.Edition);
                // New tabs are inserted first and selected.
                tabControl1.TabPages.Insert(0, tabPage);
                tabControl1.SelectedIndex = 0;
                CreateTabpageComponent(currentTabName);
            }
            // Stores the list box's checks as they were before the click, then adjusts for the
            // clicked item. When checking, updateLists drops the item because it is shown and does
            // not add it back because it is not yet checked, so Add leaves exactly one copy. When
            // unchecking, updateLists stores the item as still checked, and Remove takes it out.
            updateLists();
            if (checkState == CheckState.Checked)
            {
                _currntCheckedItems.Add(itemText);
            }
            else
            {
                _currntCheckedItems.Remove(itemText);
            }

            // The tab control is hidden when no tab is left and shown otherwise.
            if (tabControl1.TabCount == 0)
            {
                tabControl1.Visible = false;
            }
            else
            {
                tabControl1.Visible = true;
            }
        }
        /// <summary>
        /// Builds a tab's contents from its text, treating FormResults.NFPACode and Edition as the
        /// tab's standard and edition, so callers must set those first. For NFPA 13D, occupancies
        /// in category Six or Seven get an empty tab.
        /// </summary>
        private void CreateTabpageComponent(string itemText)
        {
            CategoryNumber itemCategory = this.FindItemCategory(itemText, FormResults.NFPACode);
            // Set before the builders run, because they read the category and the occupancy from
            // FormResults.
            FormResults.CategoryNumber = itemCategory;
            // Cuts the tab text at its last hyphen, so "A-B- NFPA 13 (2013)" becomes "A-B". Every
            // tab name built in occupancyCheckedLBox_ItemCheck contains that hyphen.
            FormResults.Occupancy = itemText.Substring(0, itemText.LastIndexOf('-'));
            //Create the tab component
            if (FormResults.NFPACode != NFPACode.NFPA13D || (itemCategory != CategoryNumber.Six && itemCategory != CategoryNumber.Seven))
            {
                // The panel count decides which sprinkler types are shown. One panel shows
                // Residential, two show Standard Spray and Extended Coverage, and three add
                // Residential as well.
                int panelCount = CountOfPanel(itemCategory, FormResults.NFPACode);
                (TabPage newTabPage, Panel panel, Panel titlePanel) = MakePanelinTabpage(itemText, panelCount);
                InputInfoIntoTabPage(newTabPage, itemCategory, panelCount, titlePanel);
                RichTextBox requirementsRichTxtBox = MakeRelatedRequirementPanel(newTabPage, panel);

                // The requirement text is chosen from the tab's standard and edition passed here.
                // FillRequirementRTxt.Fill also receives the box and the tab.
                requirementsRichTxtBox.Text = FillRequirementRTxt.Fill
                (
                    requirementsRichTxtBox,
                    newTabPage,
                    FormResults.NFPACode,
                    FormResults.Edition
                );
                // Called after the requirement box exists, because the note controls are
                // positioned from that box's location and size.
                MakeExtraControls(requirementsRichTxtBox, newTabPage, panel);
            }
        }
        private void MakeExtraControls(RichTextBox requirementRichTextBox, TabPage tbPage, Panel panel)
        {
            //Label
            Label lblLibrary = new Label();
            lblLibrary.Name = "lbllibrary";
            lblLibrary.Text = "Note:";
            lblLibrary.ForeColor = Color.SteelBlue;
            lblLibrary.Font = new Font("Arial", 10, FontStyle.Bold);
            lblLibrary.AutoSize = true;
            // With the designer sizes, the requirement box is at x = 26 and is 485 wide. The Note
            // label therefore lands at x = 26 + 485 + 26 = 537, level with the requirements label
            // at y = 10 + 489 + 10 = 509.
            lblLibrary.Location = new Point(requirementRichTextBox.Location.X + requirementRichTextBox.Width + Convert.ToInt32(tabControl1.Width * 0.025), 10 + panel.Height + 10);
            tbPage.Controls.Add(lblLibrary);

            //RichTxtBx
            RichTextBox richTxtBox = new RichTextBox();
            richTxtBox.ReadOnly = true;
            richTxtBox.Location = new Point(lblLibrary.Location.X, lblLibrary.Location.Y + lblLibrary.Height + 5);
            // The same size as the requirement box, so the two boxes line up side by side.
            richTxtBox.Size = new Size(requirementRichTextBox.Size.Width, requirementRichTextBox.Size.Height);
            richTxtBox.ScrollBars = RichTextBoxScrollBars.Vertical;
            // Shows whatever note is stored for the values FormResults holds while the tab is
            // built.
            richTxtBox.Text = OccupancyNoteDictionary.ReadInfo(FormResults);
            richTxtBox.Font = new Font("Arial", 11);
            richTxtBox.ForeColor = Color.SteelBlue;
            tbPage.Controls.Add(richTxtBox);

            Button addButt = new Button();
            addButt.ForeColor = Color.White;
            addButt.Font = new Font("Arial", 11);
            addButt.AutoSize = true;
            addButt.BackColor = Color.SteelBlue;
            addButt.FlatAppearance.BorderColor = Color.SteelBlue;
            tbPage.Controls.Add(addButt);
            // The lambda captures this tab's note box and page, so each tab's button edits its own
            // note.
            addButt.Click += (sender, e) => AddButt_Click(sender, e, richTxtBox, tbPage);
            // An empty note offers Add and a non-empty note offers Edit. AddButt_Click switches on
            // these exact texts.
            if (richTxtBox.Text == "")
            {
                addButt.Text = "Add Note +";
            }
            else
            {
                addButt.Text = "Edit Note";
            }
            // Placed after Text is set, so the button is right-aligned to the note box using the
            // width it has at that point.
            addButt.Location = new Point(richTxtBox.Location.X + richTxtBox.Width - addButt.Width, richTxtBox.Location.Y + richTxtBox.Height + 5);
        }
        /// <summary>
        /// The button's text serves as its state. Add or Edit unlocks the note, turns the button
        /// into Cancel and places a new Save button beside it. Cancel writes the earlier text back,
        /// locks the note again and removes Save.
        /// </summary>
        private void AddButt_Click(object sender, EventArgs e, RichTextBox richTextBox, TabPage tabPage)
        {
            Button butt = (Button)sender;
            Point buttPoint = butt.Location;
            Size buttSize = butt.Size;

            switch (((Button)butt).Text)
            {
                case "Add Note +":
                case "Edit Note":
                    richTextBox.ReadOnly = false;
                    ((Button)butt).Text = "Cancel";
                    richTextBox.BackColor = Color.White;
                    // Snapshot taken before editing begins, which Cancel writes back. This single
                    // field is shared by all tabs.
                    noteText = richTextBox.Text;

                    Button button = new Button();
                    // Save receives this button so it can reset the button's label after saving.
                    button.Click += (sender1, e1) => SaveButt_Click(sender1, e1, richTextBox, butt, tabPage);
                    button.AutoSize = true;
                    button.Text = "Save";
                    button.Font = new Font("Arial", 11);
                    button.Location = buttPoint;
                    button.Size = buttSize;
                    button.ForeColor = Color.White;
                    // Save goes to the left of the clicked button, with a 5-pixel gap.
                    button.Location = new Point(butt.Location.X - butt.Width - 5, butt.Location.Y);
                    button.BackColor = Color.SteelBlue;
                    button.FlatAppearance.BorderColor = Color.SteelBlue;
                    tabPage.Controls.Add(button);
                    break;
                case "Cancel":
                    if (richTextBox.Text == "")
                    {
                        ((Button)butt).Text = "Add Note +";
                    }
                    else
                    {
                        ((Button)butt).Text = "Edit Note";
                    }
                    richTextBox.ReadOnly = true;
                    richTextBox.Text = noteText;
                    richTextBox.BackColor = Color.FromArgb(240, 240, 240);

                    // The Save button is found by its text among the tab's buttons and removed.
                    Button saveButt = tabPage.Controls.OfType<Button>().FirstOrDefault(b => b.Text == "Save");
                    tabPage.Controls.Remove(saveButt);
                    break;
            }
        }
        /// <summary>
        /// Leaves edit mode, removes the Save button, and stores the text under the tab's occupancy,
        /// standard and edition and the orientation FormResults holds at click time.
        /// </summary>
        private void SaveButt_Click(object sender, EventArgs e, RichTextBox richTextBox, Button butt, TabPage tabPage)
        {
            richTextBox.ReadOnly = false;
            if (richTextBox.Text == "")
            {
                ((Button)butt).Text = "Add Note +";
            }
            else
            {
                ((Button)butt).Text = "Edit Note";
            }
            richTextBox.ReadOnly = true;
            richTextBox.BackColor = Color.FromArgb(240, 240, 240);
            Button saveButt = tabPage.Controls.OfType<Button>().FirstOrDefault(b => b.Text == "Save");
            tabPage.Controls.Remove(saveButt);
            // This local variable shadows the noteText field, so the Cancel snapshot is left
            // unchanged.
            string noteText = richTextBox.Text;

            FormResults.Occupancy = tabPage.Text.Substring(0, tabPage.Text.LastIndexOf('-'));
            // Saved so the list's current standard and edition are put back after the note is
            // stored under the tab's own values.
            var current = (FormResults.NFPACode, FormResults.Edition);
            (FormResults.NFPACode, FormResults.Edition) = ((NFPACode, Edition))tabPage.Tag;
            OccupancyNoteDictionary.InputInfo(FormResults, noteText);
            (FormResults.NFPACode, FormResults.Edition) = current;
        }
        /// <summary>
        /// Adds the "Related Requirements:" label 10 pixels below the panels, with a read-only box
        /// under it. The box is returned empty, and the caller fills it.
        /// </summary>
        private RichTextBox MakeRelatedRequirementPanel(TabPage newTabPage, Panel panel)
        {
            Label lblRelatedRequirement = new Label();
            lblRelatedRequirement.Text = "Related Requirements:";
            lblRelatedRequirement.ForeColor = Color.SteelBlue;
            lblRelatedRequirement.Font = new Font("Arial", 10, FontStyle.Bold);
            lblRelatedRequirement.AutoSize = true;
            lblRelatedRequirement.Location = new Point(Convert.ToInt32(tabControl1.Width * 0.025), 10 + panel.Height + 10);
            newTabPage.Controls.Add(lblRelatedRequirement);

            RichTextBox relRqReqRichSxt = new RichTextBox();
            // 1050 * 0.075 = 78.75 rounds to 79, so with integer division the width is (1050 - 79)
            // / 2 = 485. With panels 489 high, the height is 489 / 5 = 97.
            relRqReqRichSxt.Size = new Size((tabControl1.Width - Convert.ToInt32(tabControl1.Width * 0.075)) / 2, panel.Height / 5);
            relRqReqRichSxt.Location = new Point(Convert.ToInt32(tabControl1.Width * 0.025), lblRelatedRequirement.Location.Y + lblRelatedRequirement.Height + 5);
            relRqReqRichSxt.BorderStyle = BorderStyle.FixedSingle;
            relRqReqRichSxt.Paint += ReqPanel_Paint;
            relRqReqRichSxt.BackColor = Color.White;
            relRqReqRichSxt.Font = new Font("Arial", 10, FontStyle.Regular);
            relRqReqRichSxt.ForeColor = Color.SteelBlue;
            relRqReqRichSxt.ReadOnly = true;
            newTabPage.Controls.Add(relRqReqRichSxt);
            return relRqReqRichSxt;
        }
        private void ReqPanel_Paint(object sender, PaintEventArgs e)
        {
            var panel = sender as Panel;
            var color = Color.SteelBlue;
            var buttonbStyle = ButtonBorderStyle.Solid;
            var borderWidth = 4;
            ControlPaint.DrawBorder(e.Graphics, panel.ClientRectangle,
                color, borderWidth, buttonbStyle, // left
                color, borderWidth, buttonbStyle, // top
                color, borderWidth, buttonbStyle, // right
                color, borderWidth, buttonbStyle);// bottom
        }

        /// <summary>
        /// Sets FormResults.SprinklerType for each sprinkler panel in the tab, then fills that
        /// panel's titles and pictures, which read the type just set. Only direct Panel children of
        /// the tab are visited: the title strips sit inside the panels, and the text boxes and
        /// labels are not panels.
        /// </summary>
        private void InputInfoIntoTabPage
        (
            TabPage newTabPage,
            CategoryNumber categoryNumber,
            int panelCount, Panel titlePanel
        )
        {
            foreach (Control cPanel in newTabPage.Controls)
            {
                Panel pnl = cPanel as Panel;
                if (pnl != null)
                {
                    // A single panel is always Residential, whatever its name. Otherwise the name
                    // suffix panel0, panel1 or panel2 picks the type.
                    if (panelCount == 1)
                    {
                        FormResults.SprinklerType = SprinklerType.Residential;
                    }
                    else
                    if (pnl.Name == newTabPage.Text + " panel0")
                    {
                        FormResults.SprinklerType = SprinklerType.StandardSpray;
                    }
                    else if (pnl.Name == newTabPage.Text + " panel1")
                    {
                        FormResults.SprinklerType = SprinklerType.Extendedcoverage;
                    }
                    else if (pnl.Name == newTabPage.Text + " panel2")
                    {
                        FormResults.SprinklerType = SprinklerType.Residential;
                    }

                    FillPanelTitleandSubtitle(pnl, FormResults, titlePanel);
                    InsertPictureIntoPictureBoxes(pnl, FormResults.SprinklerOrientation);
                }
            }
        }
        /// <summary>
        /// Chooses each picture from the box name and the orientation: picBox0 shows the type,
        /// picBox1 coverage, picBox2 temperature and picBox3 spacing. Boxes with other names, and
        /// orientations other than the two handled, keep whatever image they already had.
        /// </summary>
        private void InsertPictureIntoPictureBoxes(Panel panel, SprinklerOrientation sprinklerOrientation)
        {
            foreach (Control cPanel in panel.Controls)
            {
                PictureBox pct = cPanel as PictureBox;
                if (pct != null)
                {
                    switch (pct.Name)
                    {
                        case "picBox0":
                            switch (sprinklerOrientation)
                            {
                                case SprinklerOrientation.Upright:
                                    pct.Image = Resources.uprightSprinklerType;
                                    break;
                                case SprinklerOrientation.Sidewall:
                                    pct.Image = Resources.sidewallSprinklerType;
                                    break;
                            }
                            break;
                        case "picBox1":
                            switch (sprinklerOrientation)
                            {
                                case SprinklerOrientation.Upright:
                                    pct.Image = Resources.uprightCoverage;
                                    break;
                                case SprinklerOrientation.Sidewall:
                                    pct.Image = Resources.sidewallCoverage;
                                    break;
                            }
                            break;
                        case "picBox3":
                            switch (sprinklerOrientation)
                            {
                                case SprinklerOrientation.Upright:
                                    pct.Image = Resources.uprightSpacing;
                                    break;
                                case SprinklerOrientation.Sidewall:
                                    pct.Image = Resources.sidewallSpacing;
                                    break;
                            }
                            break;
                        case "picBox2":
                            switch (sprinklerOrientation)
                            {
                                case SprinklerOrientation.Upright:
                                    pct.Image = Resources.uprightTemprature;
                                    break;
                                case SprinklerOrientation.Sidewall:
                                    pct.Image = Resources.sidewallTemprature;
                                    break;
                            }
                            break;
                    }
                }
            }
        }
        /// <summary>
        /// Labels inside a child panel, such as the title strip, are passed to
        /// ChangeTitleTextInPanel. Labels placed directly on the panel also go through
        /// FillSubtitleInPanel. Picture boxes and other controls are skipped.
        /// </summary>
        private void FillPanelTitleandSubtitle(Panel panel, FormResult formResults, Panel titlePanel)
        {
            Label panelSubtitleLabel = new Label();
            // A copy: the subtitles added below must not be walked (Mono's enumerator, unlike .NET's, sees them).
            foreach (Control c in panel.Controls.Cast<Control>().ToList())
            {
                Panel panelTitle = c as Panel;
                if (panelTitle != null)
                {
                    foreach (Control cl in panelTitle.Controls)
                    {
                        Label lbl = cl as Label;
                        if (lbl != null)
                        {
                            panelSubtitleLabel = new ChangeTitleTextInPanel(formResults, panel, lbl, titlePanel).Label;
                        }
                    }
                }
                else
                {
                    Label lbl = c as Label;
                    if (lbl != null)
                    {
                        _ = new FillSubtitleInPanel(new ChangeTitleTextInPanel(formResults, panel, lbl, titlePanel).Label, FormResults, panel);
                    }
                }
            }
        }
        /// <summary>
        /// Walks backwards so removing an item does not shift indexes still to be visited. Every
        /// control goes, as the rebuild adds the panels, requirement and note boxes again.
        /// </summary>
        private void DeletePreviousSubtitle()
        {
            foreach (TabPage t in tabControl1.TabPages)
            {

                for (int i = t.Controls.Count - 1; i >= 0; i--)
                {
                    t.Controls.RemoveAt(i);
                }


            }
        }
        /// <summary>
        /// NFPA 13: category One gets 3 panels and every other category gets 2. NFPA 13R: One,
        /// Three and Four get 3 and the rest get 2. NFPA 13D: One, Three and Four get 1 panel
        /// (Residential only), and Two and Five get 3. Any other 13D category, and any other
        /// standard, falls through to 3.
        /// </summary>
        private int CountOfPanel(CategoryNumber categoryNumber, NFPACode nFPACode)
        {
            switch (nFPACode)
            {
                case NFPACode.NFPA13:
                    if (categoryNumber == CategoryNumber.One)
                        return 3;
                    else
                        return 2;
                case NFPACode.NFPA13R:
                    if (categoryNumber == CategoryNumber.One || categoryNumber == CategoryNumber.Three || categoryNumber == CategoryNumber.Four)
                        return 3;
                    else
                        return 2;
                case NFPACode.NFPA13D:
                    switch (categoryNumber)
                    {
                        case CategoryNumber.One:
                        case CategoryNumber.Three:
                        case CategoryNumber.Four:
                            return 1;
                        case CategoryNumber.Two:
                        case CategoryNumber.Five:
                            return 3;
                    }
                    break;
            }
            return 3;

        }
        /// <summary>
        /// Strips the edition label after the last hyphen, then looks for the name array by array,
        /// and the first array that holds it wins. A name found in none of the checked arrays falls
        /// to the last category: Four for NFPA 13, Five for 13R and Seven for 13D. For example, a
        /// 13D name missing from Category1 to Category6 gives Seven, whose tab stays empty. None is
        /// returned only for a standard not listed here.
        /// </summary>
        private CategoryNumber FindItemCategory(string item, NFPACode nFPACode)
        {
            string findUntil = "-";
            int index = item.LastIndexOf(findUntil);
            if (index != -1)
            {
                item = item.Substring(0, index);
            }
            switch (nFPACode)
            {
                case NFPACode.NFPA13:
                    if (OccupancyCategoriesNFPA13.Category1.Contains(item))
                        return CategoryNumber.One;
                    else if (OccupancyCategoriesNFPA13.Category2.Contains(item))
                        return CategoryNumber.Two;
                    else if (OccupancyCategoriesNFPA13.Category3.Contains(item))
                        return CategoryNumber.Three;
                    else
                        return CategoryNumber.Four;
                case NFPACode.NFPA13R:
                    if (OccupancyCategoriesNFPA13R.Category1.Contains(item))
                        return CategoryNumber.One;
                    else if (OccupancyCategoriesNFPA13R.Category2.Contains(item))
                        return CategoryNumber.Two;
                    else if (OccupancyCategoriesNFPA13R.Category3.Contains(item))
                        return CategoryNumber.Three;
                    else if (OccupancyCategoriesNFPA13R.Category4.Contains(item))
                        return CategoryNumber.Four;
                    else
                        return CategoryNumber.Five;
                case NFPACode.NFPA13D:
                    if (OccupancyCategoriesNFPA13D.Category1.Contains(item))
                        return CategoryNumber.One;
                    else if (OccupancyCategoriesNFPA13D.Category2.Contains(item))
                        return CategoryNumber.Two;
                    else if (OccupancyCategoriesNFPA13D.Category3.Contains(item))
                        return CategoryNumber.Three;
                    else if (OccupancyCategoriesNFPA13D.Category4.Contains(item))
                        return CategoryNumber.Four;
                    else if (OccupancyCategoriesNFPA13D.Category5.Contains(item))
                        return CategoryNumber.Five;
                    else if (OccupancyCategoriesNFPA13D.Category6.Contains(item))
                        return CategoryNumber.Six;
                    else
                        return CategoryNumber.Seven;
            }
            return CategoryNumber.None;
        }
        /// <summary>
        /// Exact, case-sensitive match on tab text.
        /// </summary>
        private (bool tabPageExisits, TabPage tabPage) TabPageExists(string checkBoxName)
        {
            foreach (TabPage tabPage in this.tabControl1.TabPages)
            {
                if (tabPage.Text == checkBoxName)
                {
                    {
                        return (true, tabPage);
                    }
                }
            }
            // Returns null as the page when no tab matches, so callers check the flag before using
            // the page.
            return (false, null);
        }
        private void tabControl1_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Keeps _currentTabPage in step with the tab the user selects.
            _currentTabPage = tabControl1.SelectedTab;
        }
        /// <summary>
        /// Empty. The designer file subscribes it, so it must exist while that subscription does.
        /// </summary>
        private void grBoxSprinklerOrientation_Enter(object sender, EventArgs e)
        {

        }
        /// <summary>
        /// Empty. The designer file subscribes it; the orientation change is handled by
        /// RdButtOrientation_CheckedChanged.
        /// </summary>
        private void rdButtUpright_CheckedChanged(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// Sets the standard on every change of this button, whether the button is being checked or
        /// unchecked.
        /// </summary>
        private void rdButtonNFPA13_CheckedChanged(object sender, EventArgs e)
        {
            FormResults.NFPACode = NFPACode.NFPA13;
        }
        private void OccupancyForm_KeyDown(object sender, KeyEventArgs e)
        {
            // Escape closes the form. The KeyPreview setting made in the constructor lets this run
            // whichever control has focus.
            if (e.KeyCode == Keys.Escape)
            {
                this.Close();
            }
        }
        /// <summary>
        /// Empty. The designer file subscribes it; check changes are handled by
        /// occupancyCheckedLBox_ItemCheck.
        /// </summary>
        private void occupancyCheckedLBox_SelectedIndexChanged(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// Sets the standard on every change of this button, whether the button is being checked or
        /// unchecked.
        /// </summary>
        private void rdButtNFPA13R_CheckedChanged(object sender, EventArgs e)
        {
            FormResults.NFPACode = NFPACode.NFPA13R;
        }
        /// <summary>
        /// Sets the standard on every change of this button, whether the button is being checked or
        /// unchecked.
        /// </summary>
        private void rdButtNFPA13D_CheckedChanged(object sender, EventArgs e)
        {
            FormResults.NFPACode = NFPACode.NFPA13D;
        }
        /// <summary>
        /// Empty. The designer file subscribes it to panel1's Paint event.
        /// </summary>
        private void panel1_Paint(object sender, PaintEventArgs e)
        {

        }
    }
}
