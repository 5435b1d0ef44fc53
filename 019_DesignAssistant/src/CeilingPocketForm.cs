/*
 * A WinForms dialog collects unit, standard, edition, sprinkler type, and ceiling and soffit
 * elevations, then hands them to the rest of the program. On load it restores the last choices and
 * heights from Properties.Settings and resolves the stored pendent and sidewall block names
 * through BlockDefs.GetNSVBlock. The Insert button checks for empty height fields, writes every
 * choice back to Settings, then calls SetInputData. SetInputData turns the text into numbers on
 * InputData and calls SetStandardData.FromInputData. OK is then set and the form hidden. The
 * radio-button handlers keep the standard and sprinkler-type choices consistent with each other,
 * and the group boxes are painted by hand.
 */
using NSVLibUtils;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using System.Xml.Linq;
using PelnoFen;
using NorbeDor;
using GardaVik;
using Application = Autodesk.AutoCAD.ApplicationServices.Application;
using Unit = PelnoFen.Enums.Unit;
using StandardName = PelnoFen.Enums.StandardName;
using StandardEdition = PelnoFen.Enums.StandardEdition;
using SprinklerType = PelnoFen.Enums.SprinklerType;

namespace Design_Assistant
{
    /// <summary>
    /// Callers reach the modal dialog through IResultForm and read OK afterwards, because the
    /// Insert button never sets DialogResult.
    /// </summary>
    public class CeilingPocketForm : Form, IResultForm
    {
        #region Variables
        /// <summary>
        /// Caption for btnInsert; it is applied in the Load handler, not in the constructor.
        /// </summary>
        private string _buttonText;
        /// <summary>
        /// Becomes true only at the end of a successful Insert; Escape and the close box leave it
        /// false.
        /// </summary>
        public bool OK { get; set; }
        /// <summary>
        /// "NONE" marks a name with no block; Load swaps it, or an empty name, for a temporary
        /// block name.
        /// </summary>
        private string _sidewallBlkName = "NONE";
        private string _pendentBlkName = "NONE";
        /// <summary>
        /// Keeps the default ObjectId unless Load finds a block for the stored name.
        /// </summary>
        private ObjectId _sidewallBlkRef { get; set; }
        private ObjectId _pendentBlkRef { get; set; }
        #endregion
        
        /// <summary>
        /// The same dictionary instance is handed to InputData.sidewallAttributes by SetInputData,
        /// so later changes to it are seen there too.
        /// </summary>
        private Dictionary<string, string> _blockSpec { get; set; } = new Dictionary<string, string>();
        
        /// <summary>
        /// The custom painter is hooked to all four group boxes so their captions and borders share
        /// the blue style.
        /// </summary>
        public CeilingPocketForm (string buttonText)
        {
            InitializeComponent();
            // KeyPreview lets the form's KeyDown handler see Escape even while a text box or combo
            // box has focus.
            KeyPreview = true;
            _buttonText = buttonText;

            groupBox1.Paint += blueGroupBox_Paint;
            standard.Paint += blueGroupBox_Paint;
            splrType.Paint += blueGroupBox_Paint;
            groupBox4.Paint += blueGroupBox_Paint;
        }

        #region Functions
        /// <summary>
        /// Can parse string as feet
        /// But can take foot and inch too
        /// For imperial, convert inches to feet
        /// E.g. 9' 3" == 9.25 ft
        /// User may enter string as 9' 3" for ft
        ///    or 9'3"
        ///    or 9'
        ///    or 9
        /// For metric, it's simpler
        /// Just check if input string can be
        ///   parsed to double
        /// </summary>
        /// <param name="heightString"></param>
        /// <returns></returns>
        /// <exception cref="ArgumentException"></exception>
        /// <exception cref="FormatException"></exception>
        public static double ConvertToFeet(string heightString)
        {
            // Null, empty and all-blank input fail here with ArgumentException rather than
            // reaching the regexes.
            if (string.IsNullOrWhiteSpace(heightString))
            {
                throw new ArgumentException("Height string cannot be null or empty");
            }

            // Trimming first lets the anchored feet-only pattern match input with stray spaces
            // around it.
            heightString = heightString.Trim();
            
            // Check if the string is in format X' Y" or X' or X
            // Plain numbers are returned as they are
            double meter;
            // Any plain number returns unchanged, so a metric entry such as 2743 comes back as
            // 2743, not as feet. Only text that is not a number reaches the feet and inch
            // patterns.
            if (double.TryParse(heightString, out meter))
            {
                return meter;
            }


            // For feet input mode
            // Pattern for X' format (only feet, no inches)
            Regex inchesOnlyPattern = new Regex(@"^(\d+)'$");
            // Matches digits followed by one apostrophe and nothing else, e.g. 9' gives 9.0.
            Match inchesMatch = inchesOnlyPattern.Match(heightString);
            int feetOnly;

            // A digit run too long for an int fails TryParse, and the input then falls through to
            // the feet-and-inches pattern.
            if (inchesMatch.Success && 
                int.TryParse(inchesMatch.Groups[1].Value, out feetOnly))
            {
                return (double)feetOnly;
            }
            
            // This pattern is not anchored, so it finds the first "digits, optional ', spaces,
            // optional -, spaces, digits, optional "" run anywhere in the text. 9' 3", 9'3" and
            // 9'-3" all give feet 9 and inches 3, and 9 + 3 / 12.0 = 9.25.
            Regex feetInchPattern = new Regex(@"(\d+)'?\s*-?\s*(\d+)""?");
            // This runs only when neither the plain-number nor the feet-only form matched.
            Match feetInchMatch = feetInchPattern.Match(heightString);

            // Try to parse feet and inches format
            int feet;
            int inches;
            // Both groups must be digits that fit in an int; otherwise the method throws below.
            if (feetInchMatch.Success && 
                feetInchMatch.Groups.Count >= 3 &&
                int.TryParse(feetInchMatch.Groups[1].Value, out feet) && 
                int.TryParse(feetInchMatch.Groups[2].Value, out inches))
            {
                // Inches are not limited to 0 to 11, so 9' 15" gives 9 + 15 / 12.0 = 10.25.
                return feet + ((double)inches / 12.0);
            }
            

            // Reached when no pattern matched. btnInsert_Click does not catch this, so it leaves
            // the click handler after Settings were already saved.
            throw new FormatException($"Invalid height format: {heightString}. Expected formats: X' Y\", X', or X.Y");
        }
        
        /// <summary>
        /// Reads the checked radio buttons and text boxes into InputData, then calls
        /// SetStandardData.FromInputData last so it sees the completed input.
        /// </summary>
        public void SetInputData()
        {
            // Unit
            if (rdnImperial.Checked)
                InputData.Unit = Unit.Imperial;
            else
                InputData.Unit = Unit.Metric;

            // Standard
            if (rdnNFPA13D.Checked)
                InputData.StandardName = StandardName.NFPA13D;
            else if (rdnNFPA13R.Checked)
                InputData.StandardName = StandardName.NFPA13R;
            else
                InputData.StandardName = StandardName.NFPA13;
            
            // Edition
            if (Enum.TryParse("Year" + edition.SelectedItem.ToString(), out StandardEdition result))
                InputData.StandardEdition = result;
            else
            {
                // The edition is reset before throwing, so InputData never keeps a stale edition
                // from an earlier run.
                InputData.StandardEdition = default(StandardEdition);
                throw new Exception("EDITION Not supported");
            }

            // Installation
            if (rdnExtendedCoverage.Checked)
                InputData.SprinklerType = SprinklerType.Extended;
            else if (rdnStandardSpray.Checked)
                InputData.SprinklerType = SprinklerType.Standard;
            else
                InputData.SprinklerType = SprinklerType.Residential;

            // Set soffit and ceiling heights
            InputData.SoffitHeight = ConvertToFeet(txtCeilingHeight.Text) - 
                                     ConvertToFeet(txtSoffitHeight.Text);
            // SoffitHeight is the ceiling elevation minus the soffit elevation. For ceiling 9' 3"
            // and soffit 8, that is 9.25 - 8 = 1.25 ft, and the ceiling is 9.25 ft. Metric text
            // passes through ConvertToFeet unchanged, so both stay in the units typed.
            InputData.CeilingHeight = ConvertToFeet(txtCeilingHeight.Text);
            // Imperial: from feet to inches
            if (InputData.Unit == Unit.Imperial)
            {
                // Imperial values are stored in inches: 1.25 ft becomes 15 and 9.25 ft becomes
                // 111.
                InputData.SoffitHeight *= 12;
                InputData.CeilingHeight *= 12;
                // Round to 2 decimals
                InputData.SoffitHeight = Math.Round(InputData.SoffitHeight, 2);
                // Rounding happens after the multiply, so 9.333… ft becomes 112 inches, not a
                // rounded foot value times 12.
                InputData.CeilingHeight = Math.Round(InputData.CeilingHeight, 2);
            }
            
            // Pass the sidewall block attributes along
            InputData.sidewallAttributes = _blockSpec;
            // Must follow every InputData assignment above, including the attributes, since
            // FromInputData works from InputData.
            SetStandardData.FromInputData();
        }
        #endregion
        #region Form Stuffs
        /// <summary>
        /// The cast assumes sender is a GroupBox; only group boxes are hooked to this handler, in
        /// the constructor.
        /// </summary>
        private void blueGroupBox_Paint(object sender, PaintEventArgs e)
        {
            // This functions uses specific ForeColor for GroupBox,
            // Which is customized steel blue
            GroupBox blueGroup = (GroupBox)(sender as GroupBox);
            // The caption uses the form's dark blue and the border uses SteelBlue.
            DrawGroupBox(blueGroup, e.Graphics, 
                Color.FromArgb(21, 87, 138), 
                Color.SteelBlue);
        }

        /// <summary>
        /// Paints over the system drawing: first clears the box, then draws the caption and four
        /// border lines by hand.
        /// </summary>
        private void DrawGroupBox(GroupBox box, Graphics g, Color textColor, Color borderColor)
        {
            if (box != null)
            {
                Brush textBrush = new SolidBrush(textColor);
                Brush borderBrush = new SolidBrush(borderColor);
                Pen borderPen = new Pen(borderBrush);
                SizeF strSize = g.MeasureString(box.Text, box.Font);
                // The rectangle starts half a caption height down, so the top border runs through
                // the middle of the text. The whole box is cleared to the form's BackColor first.
                // The top edge is drawn in two pieces that leave a gap from Padding.Left to
                // Padding.Left plus the measured text width, where the caption sits.
                Rectangle rect = new Rectangle(box.ClientRectangle.X,
                                               box.ClientRectangle.Y + (int)(strSize.Height / 2),
                                               box.ClientRectangle.Width - 1,
                                               box.ClientRectangle.Height - (int)(strSize.Height / 2) - 1);

                // Clear text and border
                g.Clear(this.BackColor);
                // Draw text
                g.DrawString(box.Text, box.Font, textBrush, box.Padding.Left, 0);

                // Drawing Border
                //Left
                g.DrawLine(borderPen, rect.Location, new Point(rect.X, rect.Y + rect.Height));
                //Right
                g.DrawLine(borderPen, new Point(rect.X + rect.Width, rect.Y), new Point(rect.X + rect.Width, rect.Y + rect.Height));
                //Bottom
                g.DrawLine(borderPen, new Point(rect.X, rect.Y + rect.Height), new Point(rect.X + rect.Width, rect.Y + rect.Height));
                //Top1
                g.DrawLine(borderPen, new Point(rect.X, rect.Y), new Point(rect.X + box.Padding.Left, rect.Y));
                //Top2
                g.DrawLine(borderPen, new Point(rect.X + box.Padding.Left + (int)(strSize.Width), rect.Y), new Point(rect.X + rect.Width, rect.Y));
            }
        }
        /// <summary>
        /// Restores the last-used edition, unit, standard and heights from Settings, then resolves
        /// the stored block names.
        /// </summary>
        private void RoomInputsForm_Load(object sender, EventArgs e)
        {
            edition.DataSource = FormPopulator.StandardEditions;
            // A stored index that is out of range for the list raises an exception here.
            edition.SelectedIndex = Properties.Settings.Default.Edition;
            
            // Add a horizontal line at top with colored
            var topLine = new Panel();
            topLine.Location = new Point(0, 0);
            topLine.Width = this.Width;
            topLine.Height = 1;
            topLine.BackColor = Color.FromArgb(21, 87, 138);
            this.Controls.Add(topLine);
            
            // Prebuilt section
            // Settings is a singleton
            // Which hold its attributes globally
            // After user clicks "Insert"
            // The value is assigned
            // Next time the software is used
            // It automatically assign the last user input
            // It has a "default value" as well

            int unit = Properties.Settings.Default.Unit;
            // Unit codes match btnInsert_Click: 0 is metric and 1 is imperial. Any other value
            // leaves both buttons unchecked. Checking a button here runs its CheckedChanged
            // handler while the height boxes are still empty, so no value is converted; only the
            // unit labels are set.
            switch (unit)
            {
                case 0:
                    rdnMetric.Checked = true;
                    rdnImperial.Checked = false;
                    break;
                case 1:
                    rdnMetric.Checked = false;
                    rdnImperial.Checked = true;
                    break;
            }

            int standard = Properties.Settings.Default.Standard;
            // Codes 0, 1 and 2 are NFPA 13, 13D and 13R, the same mapping btnInsert_Click writes.
            // Checking 13D or 13R also forces Residential through their handlers.
            switch (standard)
            {
                case (0):
                    rdnNFPA13.Checked = true;
                    break;
                case (2):
                    rdnNFPA13R.Checked = true;
                    break;
                case (1):
                    rdnNFPA13D.Checked = true;
                    break;
                default:
                    rdnNFPA13.Checked = true;
                    break;
            }

            // Heights are filled after the unit is restored, so the unit handlers above cannot
            // rescale the saved values.
            txtCeilingHeight.Text = Properties.Settings.Default.CeilingHeight;
            txtSoffitHeight.Text = Properties.Settings.Default.SoffitHeight;

            // Prohibit all except numbers
            foreach (var item in this.Controls)
            {
                // The loop looks only at the form's direct child controls.
                TextBox box = item as TextBox;
                if (box != null)
                {
                    box.KeyPress += TextBox_KeyPress;
                }
            }

            // AUTOCAD
            Document doc = Application.DocumentManager.MdiActiveDocument;
            Database db = doc.Database;
            Editor ed = doc.Editor;
            
            // The caption passed to the constructor is applied here.
            btnInsert.Text = _buttonText;

            // Last used block names
            _pendentBlkName = Properties.Settings.Default.NSLPendentBLKName;
            // Pendent and sidewall names are resolved the same way. Each keeps its stored name
            // whether or not a block is found, and gets a temporary name when the stored one is
            // empty or "NONE".
            _sidewallBlkName = Properties.Settings.Default.NSLSidewallBLKName;
            
            // Check if it's referenced to a block
            if (!string.IsNullOrEmpty(_pendentBlkName) && _pendentBlkName != "NONE")
            {
                // A stored name with no block behind it is kept, with no block id.
                if (BlockDefs.GetNSVBlock(_pendentBlkName) is ObjectId blkRef)
                    _pendentBlkRef = blkRef; 
            }
            // If the project doesn't have any registered BlockRef
            else
            {
                // Temporary
                _pendentBlkName = "NSVPENDENTTEMPSPRINKLER";
            }
            
            // Check if it's referenced to a block
            if (!string.IsNullOrEmpty(_sidewallBlkName) && _sidewallBlkName != "NONE")
            {
                // The pattern assigns only when GetNSVBlock gives back an ObjectId; otherwise
                // _sidewallBlkRef keeps its default.
                if (BlockDefs.GetNSVBlock(_sidewallBlkName) is ObjectId blkRef)
                    _sidewallBlkRef = blkRef; 
            }
            // If the project doesn't have any registered BlockRef
            else
            {
                // Temporary
                _sidewallBlkName = "NSVSIDETEMPSPRINKLER";
            }
        }

        private void rdnPendent_CheckedChanged(object sender, EventArgs e)
        {
        }

        private void rdnSideWall_CheckedChanged(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// On a unit switch both handlers fire, one for the button being unchecked and one for the
        /// button being checked. Each converts only when its own button is checked, so the heights
        /// are converted once.
        /// </summary>
        private void rdbtnImperial_CheckedChanged(object sender, EventArgs e)
        {
            if (rdnImperial.Checked)
            {
                double num1 = 0;
                double num2 = 0;
                // Text that is not a plain number, such as 9' 3", is left as it is.
                bool result1 = double.TryParse(this.txtCeilingHeight.Text, out num1);
                bool result2 = double.TryParse(this.txtSoffitHeight.Text, out num2);
                // Millimetres to whole feet: 2743 / 304.8 = 8.99…, which rounds to 9. Rounding to
                // 0 places drops the fraction, so 2819 mm gives 9, not 9.25.
                if (result1)
                    this.txtCeilingHeight.Text = (Math.Round(num1 / 304.8, 0)).ToString();
                if (result2)
                    this.txtSoffitHeight.Text = (Math.Round(num2 / 304.8, 0)).ToString();
            }

            // The labels only follow the checked button; the same block sits in both unit
            // handlers.
            if (rdnMetric.Checked)
            {
                lblUnit1.Text = "mm";
                lblUnit2.Text = "mm";
            }
            else
            {
                lblUnit1.Text = "ft";
                lblUnit2.Text = "ft";
            }
        }

        /// <summary>
        /// Converts plain numbers from feet to millimetres when Metric becomes checked.
        /// </summary>
        private void rdbtnMetric_CheckedChanged(object sender, EventArgs e)
        {
            if (rdnMetric.Checked)
            {
                double num1 = 0;
                double num2 = 0;
                bool result1 = double.TryParse(this.txtCeilingHeight.Text, out num1);
                bool result2 = double.TryParse(this.txtSoffitHeight.Text, out num2);
                // Feet to whole millimetres: 9 * 304.8 = 2743.2, which rounds to 2743.
                if (result1)
                    this.txtCeilingHeight.Text = Math.Round(num1 * 304.8, 0).ToString();
                if (result2)
                    this.txtSoffitHeight.Text = Math.Round(num2 * 304.8, 0).ToString();
            }

            if (rdnMetric.Checked)
            {
                lblUnit1.Text = "mm";
                lblUnit2.Text = "mm";
            }
            else
            {
                lblUnit1.Text = "ft";
                lblUnit2.Text = "ft";
            }
        }

        #endregion

        #region Active Form Button
        /// <summary>
        /// OK is set to true only after the empty-field check has passed and the input is stored.
        /// </summary>
        private void btnInsert_Click(object sender, EventArgs e)
        {
            // Validation
            // Here, only empty input is checked
            if (string.IsNullOrEmpty(txtCeilingHeight.Text) ||
                string.IsNullOrEmpty(txtSoffitHeight.Text) )
            {
                // Only emptiness is checked here. Text that cannot be parsed is caught later by
                // ConvertToFeet, inside SetInputData.
                MessageBox.Show("Please fill required fields");

                return;
            }

            // Edition
            Properties.Settings.Default.Edition = edition.SelectedIndex;

            // Infos
            Properties.Settings.Default.CeilingHeight = txtCeilingHeight.Text;
            // Heights are saved as the raw text, so Load restores exactly what was typed.
            Properties.Settings.Default.SoffitHeight = txtSoffitHeight.Text;

            // Unit
            if (rdnMetric.Checked)
                Properties.Settings.Default.Unit = 0;
            else
                Properties.Settings.Default.Unit = 1;

            // Standard
            if (rdnNFPA13.Checked)
                Properties.Settings.Default.Standard = 0;
            else if (rdnNFPA13D.Checked)
                Properties.Settings.Default.Standard = 1;
            else
                Properties.Settings.Default.Standard = 2;

            // Sprinkler Type
            if (rdnResidential.Checked)
                Properties.Settings.Default.SprinklerType = 1;
            else if (rdnExtendedCoverage.Checked)
                Properties.Settings.Default.SprinklerType = 0;
            else
                Properties.Settings.Default.SprinklerType = 2;

            // BlockName
            Properties.Settings.Default.NSLPendentBLKName = _pendentBlkName;
            // The stored sidewall name is updated only when the field is not null.
            if (_sidewallBlkName != null)
                // Project may not have sidewall sprinklers
                Properties.Settings.Default.NSLSidewallBLKName = _sidewallBlkName;

            // Store information
            Properties.Settings.Default.Save();
            // Settings are saved before this call, so a format or edition exception still leaves
            // the new values stored while OK stays false.
            SetInputData();
            // Set only after SetInputData returns without throwing, so true means InputData is
            // filled.
            OK = true;
            // Hide rather than Close keeps the instance and its OK value available to the caller.
            this.Hide();
        }
        #endregion
        #region Control event handler
        /// <summary>
        /// Choosing NFPA 13 re-enables the two sprinkler types that 13R and 13D turn off.
        /// </summary>
        private void rdnNFPA13_CheckedChanged(object sender, EventArgs e)
        {
            if (rdnNFPA13.Checked == true)
            {
                splrType.Enabled = true;
                rdnStandardSpray.Enabled = true;
                rdnExtendedCoverage.Enabled = true;
            }
        }

        /// <summary>
        /// 13R forces Residential, and checking Residential runs its handler, which re-enables 13R
        /// and 13D.
        /// </summary>
        private void rdnNFPA13R_CheckedChanged(object sender, EventArgs e)
        {
            if (rdnNFPA13R.Checked == true)
            {
                rdnResidential.Checked = true;
                rdnStandardSpray.Enabled = false;
                rdnExtendedCoverage.Enabled = false;
            }
        }

        private void rndNFPA13D_CheckedChanged(object sender, EventArgs e)
        {
            if (rdnNFPA13D.Checked == true)
            {
                rdnResidential.Checked = true;
                rdnStandardSpray.Enabled = false;
                rdnExtendedCoverage.Enabled = false;
            }
        }
        
        /// <summary>
        /// Extended Coverage forces NFPA 13 and locks out 13R and 13D; checking NFPA 13 runs its
        /// handler, which keeps both sprinkler types enabled.
        /// </summary>
        private void rdnExtendedCoverage_CheckedChanged(object sender, EventArgs e)
        {
            if (rdnExtendedCoverage.Checked == true)
            {
                rdnNFPA13.Checked = true;
                rdnNFPA13R.Enabled = false;
                rdnNFPA13D.Enabled = false;
            }
        }

        /// <summary>
        /// Residential is the only type that unlocks 13R and 13D again after Standard Spray or
        /// Extended Coverage disabled them.
        /// </summary>
        private void rdnResidential_CheckedChanged(object sender, EventArgs e)
        {
            if (rdnResidential.Checked == true)
            {
                rdnNFPA13D.Enabled = true;
                rdnNFPA13R.Enabled = true;
            }
        }

        private void rdnStandardSpray_CheckedChanged(object sender, EventArgs e)
        {
            if (rdnStandardSpray.Checked == true)
            {
                rdnNFPA13.Checked = true;
                rdnNFPA13R.Enabled = false;
                rdnNFPA13D.Enabled = false;
            }
        }
        private void sideWallSpacing_SelectedIndexChanged(object sender, EventArgs e)
        {
        }
        private void pendentSpacing_SelectedIndexChanged(object sender, EventArgs e)
        {
        }
        private void SprinklerLayoutForm_KeyDown(object sender, KeyEventArgs e)
        {
            // Escape closes the form without touching OK or Settings.
            if (e.KeyCode == Keys.Escape)
            {
                this.Close();
            }
        }
        /// <summary>
        /// Setting Handled to true drops the typed character.
        /// </summary>
        private void TextBox_KeyPress(object sender, KeyPressEventArgs e)
        {
            // Allow only numbers, control keys (like backspace), and a decimal point
            if (!char.IsControl(e.KeyChar) && !char.IsDigit(e.KeyChar) && (e.KeyChar != '.'))
            {
                // Backspace and other control keys pass, so the text can still be edited.
                e.Handled = true;
            }
            
            // Allow only one decimal point
            if (e.KeyChar == '.' && ((TextBox)sender).Text.Contains('.'))
            {
                // A second '.' is dropped when the box already holds one; this checks the current
                // text, not the caret position.
                e.Handled = true;
            }
        }

        #endregion

        #region InitializeComponent()
        /// <summary>
        ///  Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private Label lblCeilingHeight;
        private Label lblSoffitHeight;
        private TextBox txtCeilingHeight;
        private TextBox txtSoffitHeight;
        private Button btnInsert;
        private RadioButton rdnImperial;
        private RadioButton rdnMetric;
        private Label lblUnit1;
        private Label lblUnit2;
        private RadioButton rdnResidential;
        private GroupBox splrType;
        private RadioButton rdnExtendedCoverage;
        private RadioButton rdnStandardSpray;
        private GroupBox standard;
        private RadioButton rdnNFPA13D;
        private RadioButton rdnNFPA13R;
        private RadioButton rdnNFPA13;
        private GroupBox groupBox1;
        private Label lblEdition;
        private GroupBox groupBox4;
        private ComboBox edition;
        /// <summary>
        ///  Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // components holds designer-created resources and is disposed only on an explicit
            // Dispose.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        /// <summary>
        /// Besides layout, this wires every radio button's CheckedChanged handler and the form's
        /// Load and KeyDown handlers.
        /// </summary>
        private void InitializeComponent()
        {
            lblCeilingHeight = new Label();
            lblSoffitHeight = new Label();
            btnInsert = new Button();
            lblUnit1 = new Label();
            lblUnit2 = new Label();
            splrType = new GroupBox();
            rdnExtendedCoverage = new RadioButton();
            rdnStandardSpray = new RadioButton();
            rdnResidential = new RadioButton();
            standard = new GroupBox();
            lblEdition = new Label();
            edition = new ComboBox();
            rdnNFPA13D = new RadioButton();
            rdnNFPA13R = new RadioButton();
            rdnNFPA13 = new RadioButton();
            groupBox1 = new GroupBox();
            rdnMetric = new RadioButton();
            rdnImperial = new RadioButton();
            groupBox4 = new GroupBox();
            txtCeilingHeight = new TextBox();
            txtSoffitHeight = new TextBox();
            splrType.SuspendLayout();
            standard.SuspendLayout();
            groupBox1.SuspendLayout();
            groupBox4.SuspendLayout();
            SuspendLayout();
            // 
            // lblCeilingHeight
            // 
            lblCeilingHeight.AutoSize = true;
            lblCeilingHeight.Font = new Font("Arial", 9F, FontStyle.Regular, GraphicsUnit.Point, 0);
            lblCeilingHeight.Location = new Point(5, 20);
            lblCeilingHeight.Margin = new Padding(2, 0, 2, 0);
            lblCeilingHeight.Name = "lblCeilingHeight";
            lblCeilingHeight.Size = new Size(122, 15);
            lblCeilingHeight.TabIndex = 6;
            lblCeilingHeight.Text = "Ceiling Elv. from floor";
            // 
            // lblSoffitHeight
            // 
            lblSoffitHeight.AutoSize = true;
            lblSoffitHeight.Font = new Font("Arial", 9F, FontStyle.Regular, GraphicsUnit.Point, 0);
            lblSoffitHeight.Location = new Point(5, 44);
            lblSoffitHeight.Margin = new Padding(2, 0, 2, 0);
            lblSoffitHeight.Name = "lblSoffitHeight";
            lblSoffitHeight.Size = new Size(110, 15);
            lblSoffitHeight.TabIndex = 7;
            lblSoffitHeight.Text = "Soffit Elv. from floor";
            // 
            // btnInsert
            // 
            btnInsert.BackColor = Color.FromArgb(21, 87, 138);
            btnInsert.FlatStyle = FlatStyle.Flat;
            btnInsert.Font = new Font("Arial", 9.75F, FontStyle.Bold, GraphicsUnit.Point, 0);
            btnInsert.ForeColor = Color.White;
            btnInsert.Location = new Point(11, 211);
            btnInsert.Margin = new Padding(2);
            btnInsert.Name = "btnInsert";
            btnInsert.Size = new Size(417, 29);
            btnInsert.TabIndex = 0;
            btnInsert.UseVisualStyleBackColor = false;
            btnInsert.Click += btnInsert_Click;
            // 
            // lblUnit1
            // 
            lblUnit1.AutoSize = true;
            lblUnit1.Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            lblUnit1.Location = new Point(182, 21);
            lblUnit1.Margin = new Padding(2, 0, 2, 0);
            lblUnit1.Name = "lblUnit1";
            lblUnit1.Size = new Size(35, 14);
            lblUnit1.TabIndex = 5;
            lblUnit1.Text = "label1";
            // 
            // lblUnit2
            // 
            lblUnit2.AutoSize = true;
            lblUnit2.Font = new Font("Arial", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            lblUnit2.Location = new Point(182, 45);
            lblUnit2.Margin = new Padding(2, 0, 2, 0);
            lblUnit2.Name = "lblUnit2";
            lblUnit2.Size = new Size(35, 14);
            lblUnit2.TabIndex = 5;
            lblUnit2.Text = "label1";
            // 
            // splrType
            // 
            splrType.BackColor = Color.Transparent;
            splrType.Controls.Add(rdnExtendedCoverage);
            splrType.Controls.Add(rdnStandardSpray);
            splrType.Controls.Add(rdnResidential);
            splrType.Font = new Font("Arial", 9.75F, FontStyle.Bold, GraphicsUnit.Point, 178);
            splrType.ForeColor = Color.FromArgb(21, 87, 138);
            splrType.Location = new Point(8, 92);
            splrType.Name = "splrType";
            splrType.Size = new Size(190, 114);
            splrType.TabIndex = 10;
            splrType.TabStop = false;
            splrType.Text = "Sprinkler Type";
            // 
            // rdnExtendedCoverage
            // 
            rdnExtendedCoverage.BackColor = Color.Transparent;
            rdnExtendedCoverage.Font = new Font("Arial", 9F, FontStyle.Regular, GraphicsUnit.Point, 178);
            rdnExtendedCoverage.Location = new Point(6, 73);
            rdnExtendedCoverage.Name = "rdnExtendedCoverage";
            rdnExtendedCoverage.Size = new Size(164, 18);
            rdnExtendedCoverage.TabIndex = 2;
            rdnExtendedCoverage.TabStop = true;
            rdnExtendedCoverage.Text = "Extended Coverage";
            rdnExtendedCoverage.UseVisualStyleBackColor = true;
            rdnExtendedCoverage.CheckedChanged += rdnExtendedCoverage_CheckedChanged;
            // 
            // rdnStandardSpray
            // 
            rdnStandardSpray.BackColor = Color.Transparent;
            rdnStandardSpray.Font = new Font("Arial", 9F, FontStyle.Regular, GraphicsUnit.Point, 178);
            rdnStandardSpray.Location = new Point(6, 49);
            rdnStandardSpray.Name = "rdnStandardSpray";
            rdnStandardSpray.Size = new Size(119, 17);
            rdnStandardSpray.TabIndex = 1;
            rdnStandardSpray.TabStop = true;
            rdnStandardSpray.Text = "Standard Spray";
            rdnStandardSpray.UseVisualStyleBackColor = true;
            rdnStandardSpray.CheckedChanged += rdnStandardSpray_CheckedChanged;
            // 
            // rdnResidential
            // 
            rdnResidential.BackColor = Color.Transparent;
            rdnResidential.Font = new Font("Arial", 9F, FontStyle.Regular, GraphicsUnit.Point, 178);
            rdnResidential.Location = new Point(6, 25);
            rdnResidential.Name = "rdnResidential";
            rdnResidential.Size = new Size(119, 17);
            rdnResidential.TabIndex = 0;
            rdnResidential.TabStop = true;
            rdnResidential.Text = "Residential";
            rdnResidential.UseVisualStyleBackColor = true;
            rdnResidential.CheckedChanged += rdnResidential_CheckedChanged;
            // 
            // standard
            // 
            standard.BackColor = Color.Transparent;
            standard.Controls.Add(lblEdition);
            standard.Controls.Add(edition);
            standard.Controls.Add(rdnNFPA13D);
            standard.Controls.Add(rdnNFPA13R);
            standard.Controls.Add(rdnNFPA13);
            standard.Font = new Font("Arial", 9.75F, FontStyle.Bold, GraphicsUnit.Point, 0);
            standard.ForeColor = Color.FromArgb(21, 87, 138);
            standard.Location = new Point(204, 92);
            standard.Name = "standard";
            standard.Size = new Size(221, 114);
            standard.TabIndex = 9;
            standard.TabStop = false;
            standard.Text = "Standard";
            // 
            // lblEdition
            // 
            lblEdition.AutoSize = true;
            lblEdition.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            lblEdition.Location = new Point(8, 22);
            lblEdition.Margin = new Padding(2, 0, 2, 0);
            lblEdition.Name = "lblEdition";
            lblEdition.Size = new Size(39, 13);
            lblEdition.TabIndex = 15;
            lblEdition.Text = "Edition";
            // 
            // edition
            // 
            edition.BackColor = Color.SteelBlue;
            edition.DropDownStyle = ComboBoxStyle.DropDownList;
            edition.FlatStyle = FlatStyle.Flat;
            edition.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            edition.ForeColor = Color.White;
            edition.FormattingEnabled = true;
            edition.Location = new Point(56, 19);
            edition.Margin = new Padding(2);
            edition.Name = "edition";
            edition.Size = new Size(92, 21);
            edition.TabIndex = 12;
            // 
            // rdnNFPA13D
            // 
            rdnNFPA13D.BackColor = Color.Transparent;
            rdnNFPA13D.Font = new Font("Arial", 9F, FontStyle.Regular, GraphicsUnit.Point, 178);
            rdnNFPA13D.Location = new Point(7, 89);
            rdnNFPA13D.Name = "rdnNFPA13D";
            rdnNFPA13D.Size = new Size(119, 17);
            rdnNFPA13D.TabIndex = 2;
            rdnNFPA13D.TabStop = true;
            rdnNFPA13D.Text = "NFPA 13D";
            rdnNFPA13D.UseVisualStyleBackColor = true;
            rdnNFPA13D.CheckedChanged += rndNFPA13D_CheckedChanged;
            // 
            // rdnNFPA13R
            // 
            rdnNFPA13R.BackColor = Color.Transparent;
            rdnNFPA13R.Font = new Font("Arial", 9F, FontStyle.Regular, GraphicsUnit.Point, 178);
            rdnNFPA13R.Location = new Point(6, 66);
            rdnNFPA13R.Name = "rdnNFPA13R";
            rdnNFPA13R.Size = new Size(119, 17);
            rdnNFPA13R.TabIndex = 1;
            rdnNFPA13R.TabStop = true;
            rdnNFPA13R.Text = "NFPA 13R";
            rdnNFPA13R.UseVisualStyleBackColor = true;
            rdnNFPA13R.CheckedChanged += rdnNFPA13R_CheckedChanged;
            // 
            // rdnNFPA13
            // 
            rdnNFPA13.AutoEllipsis = true;
            rdnNFPA13.BackColor = Color.Transparent;
            rdnNFPA13.Font = new Font("Arial", 9F, FontStyle.Regular, GraphicsUnit.Point, 178);
            rdnNFPA13.Location = new Point(6, 43);
            rdnNFPA13.Name = "rdnNFPA13";
            rdnNFPA13.Size = new Size(119, 17);
            rdnNFPA13.TabIndex = 0;
            rdnNFPA13.TabStop = true;
            rdnNFPA13.Text = "NFPA 13";
            rdnNFPA13.UseVisualStyleBackColor = true;
            rdnNFPA13.CheckedChanged += rdnNFPA13_CheckedChanged;
            // 
            // groupBox1
            // 
            groupBox1.BackColor = Color.Transparent;
            groupBox1.Controls.Add(rdnMetric);
            groupBox1.Controls.Add(rdnImperial);
            groupBox1.Font = new Font("Arial", 9.75F, FontStyle.Bold, GraphicsUnit.Point, 0);
            groupBox1.ForeColor = Color.FromArgb(21, 87, 138);
            groupBox1.Location = new Point(8, 5);
            groupBox1.Name = "groupBox1";
            groupBox1.Size = new Size(190, 81);
            groupBox1.TabIndex = 7;
            groupBox1.TabStop = false;
            groupBox1.Text = "Unit";
            // 
            // rdnMetric
            // 
            rdnMetric.BackColor = Color.Transparent;
            rdnMetric.Font = new Font("Arial", 9F, FontStyle.Regular, GraphicsUnit.Point, 0);
            rdnMetric.ForeColor = Color.FromArgb(21, 87, 138);
            rdnMetric.Location = new Point(5, 52);
            rdnMetric.Margin = new Padding(2);
            rdnMetric.Name = "rdnMetric";
            rdnMetric.Size = new Size(87, 17);
            rdnMetric.TabIndex = 1;
            rdnMetric.TabStop = true;
            rdnMetric.Text = "Metric";
            rdnMetric.UseVisualStyleBackColor = true;
            rdnMetric.CheckedChanged += rdbtnMetric_CheckedChanged;
            // 
            // rdnImperial
            // 
            rdnImperial.BackColor = Color.Transparent;
            rdnImperial.Font = new Font("Arial", 9F, FontStyle.Regular, GraphicsUnit.Point, 0);
            rdnImperial.ForeColor = Color.FromArgb(21, 87, 138);
            rdnImperial.Location = new Point(5, 26);
            rdnImperial.Margin = new Padding(2);
            rdnImperial.Name = "rdnImperial";
            rdnImperial.Size = new Size(73, 19);
            rdnImperial.TabIndex = 0;
            rdnImperial.TabStop = true;
            rdnImperial.Text = "Imperial";
            rdnImperial.UseVisualStyleBackColor = true;
            rdnImperial.CheckedChanged += rdbtnImperial_CheckedChanged;
            // 
            // groupBox4
            // 
            groupBox4.BackColor = Color.Transparent;
            groupBox4.Controls.Add(lblCeilingHeight);
            groupBox4.Controls.Add(lblSoffitHeight);
            groupBox4.Controls.Add(txtCeilingHeight);
            groupBox4.Controls.Add(txtSoffitHeight);
            groupBox4.Controls.Add(lblUnit1);
            groupBox4.Controls.Add(lblUnit2);
            groupBox4.Font = new Font("Arial", 9.75F, FontStyle.Bold, GraphicsUnit.Point, 0);
            groupBox4.ForeColor = Color.FromArgb(21, 87, 138);
            groupBox4.Location = new Point(204, 12);
            groupBox4.Name = "groupBox4";
            groupBox4.Size = new Size(221, 74);
            groupBox4.TabIndex = 17;
            groupBox4.TabStop = false;
            groupBox4.Text = "Installation Info";
            // 
            // txtCeilingHeight
            // 
            txtCeilingHeight.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            txtCeilingHeight.ForeColor = Color.FromArgb(21, 87, 138);
            txtCeilingHeight.Location = new Point(132, 18);
            txtCeilingHeight.Margin = new Padding(2);
            txtCeilingHeight.Name = "txtCeilingHeight";
            txtCeilingHeight.Size = new Size(46, 20);
            txtCeilingHeight.TabIndex = 1;
            // 
            // txtSoffitHeight
            // 
            txtSoffitHeight.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, 0);
            txtSoffitHeight.ForeColor = Color.FromArgb(21, 87, 138);
            txtSoffitHeight.Location = new Point(132, 42);
            txtSoffitHeight.Margin = new Padding(2);
            txtSoffitHeight.Name = "txtSoffitHeight";
            txtSoffitHeight.Size = new Size(46, 20);
            txtSoffitHeight.TabIndex = 2;
            // 
            // CeilingPocketForm
            // 
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = Color.WhiteSmoke;
            ClientSize = new Size(434, 246);
            Controls.Add(groupBox4);
            Controls.Add(groupBox1);
            Controls.Add(standard);
            Controls.Add(splrType);
            Controls.Add(btnInsert);
            ForeColor = Color.White;
            FormBorderStyle = FormBorderStyle.FixedSingle;
            Margin = new Padding(2);
            MaximizeBox = false;
            Name = "CeilingPocketForm";
            Text = "Check NSL";
            Load += RoomInputsForm_Load;
            KeyDown += SprinklerLayoutForm_KeyDown;
            splrType.ResumeLayout(false);
            standard.ResumeLayout(false);
            standard.PerformLayout();
            groupBox1.ResumeLayout(false);
            groupBox4.ResumeLayout(false);
            groupBox4.PerformLayout();
            ResumeLayout(false);
        }

        #endregion

        #endregion

        #region Added later
        /// <summary>
        /// Explicit interface method so callers holding an IResultForm get the modal
        /// Form.ShowDialog.
        /// </summary>
        DialogResult IResultForm.ShowDialog()
        {
            return base.ShowDialog();
        }

        #endregion

    }
}
