/*
 * Builds a fixed-size information dialog from a form name and an ordered set of title/description
 * pairs. The constructor picks the button captions and options for one of four known form names,
 * then stacks a label and a justified rich text box per pair inside a scrolling panel. Each
 * Add/button helper takes a layout cursor and returns the point where the next control goes. The
 * buttons sit below the panel. Button_Click records the choice in Apply and in the saved
 * ApplyButton setting, then closes the form.
 */
using static Design_Assistant.CompleteInfoForm;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Design_Assistant
{
    public partial class InformationForm : Form
    {
        /// <summary>
        /// Button captions for the current form name; index 0 is the Apply caption and index 1,
        /// when present, the second button's caption. It stays null unless formName is one of the
        /// four names tested below, and its Count is read in the loop.
        /// </summary>
        private List<string> _buttons;

        /// <summary>
        /// Form width captured at construction; button positions are measured back from it.
        /// </summary>
        private int _width { get; set; }
        /// <summary>
        /// Null until Button_Click sets it; that handler only ever assigns true, so any other way
        /// of closing leaves it null.
        /// </summary>
        public bool? Apply { get; set; }
        public bool DontShowAgain { get; private set; }
        /// <summary>
        /// When true, a "Don't Show Again" checkbox is placed level with the buttons; only the
        /// Pendent branch sets it.
        /// </summary>
        private bool _dontShowCheckBox { get; set; }

        /// <summary>
        /// When true and no checkbox is wanted, an NFSA Resources button is added at the left; the
        /// checkbox takes precedence.
        /// </summary>
        private bool _nfsaButton;
        /// <summary>
        /// Upper limit on mainPanel height, taken from the 70% height chosen in the branch below.
        /// </summary>
        int maxHeight = 0;

        public InformationForm(string formName, Dictionary<string, string> titleAndDescription, Icon icon)
        {
            // Must run first, since it creates mainPanel and singleButton, which the rest of the
            // constructor uses.
            InitializeComponent();

            // Lets the form's KeyDown handler see Escape even while a child control has focus.
            KeyPreview = true;

            Text = formName;

            _width = this.Width;

            // Two-pixel accent strip across the top of the form.
            Panel topPanel = new Panel();
            topPanel.Width = this.Width;
            topPanel.Height = 2;
            topPanel.BackColor = Color.FromArgb(21, 87, 138);

            Controls.Add(topPanel);

            Icon = icon;

            this.BackColor = Color.FromArgb(21, 87, 138);
            mainPanel.BackColor = Color.WhiteSmoke;
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;

            // Layout cursor: each helper places its control here and returns the position for the
            // next one.
            Point location = new Point(10, 5);

            mainPanel.Visible = false;

            // Each branch sets the buttons and flags and gives the panel 70% of the form height,
            // e.g. a form 420 px high gives 294 px.
            if (formName == "Ceiling Pocket Rule")
            {              
                _buttons = new List<string>() { "Apply", "Ignore" };
                _dontShowCheckBox = false;
                _nfsaButton = false;
                mainPanel.Width = Convert.ToInt32(_width);
                mainPanel.Height = Convert.ToInt32(this.Height * 0.7);
                mainPanel.Location = new Point(0, 0);
                mainPanel.Visible = true;
            }
            else if (formName == "More Info")
            {
                _buttons = new List<string>() { "Apply" };
                _dontShowCheckBox = false;
                _nfsaButton = false;
                mainPanel.Width = Convert.ToInt32(_width);
                mainPanel.Height = Convert.ToInt32(this.Height * 0.7);
                mainPanel.Location = new Point(0, 0);
                mainPanel.Visible = true;
            }
            else if (formName == "Pendent Sprinkler Required")
            {
                _buttons = new List<string>() { "Apply" };
                _dontShowCheckBox = true;
                _nfsaButton = false;
                mainPanel.Width = Convert.ToInt32(_width);
                mainPanel.Height = Convert.ToInt32(this.Height * 0.7);
                mainPanel.Location = new Point(0, 0);
                mainPanel.Visible = true;
            }
            else if (formName == "Small Room")
            {
                _buttons = new List<string>() { "Apply", "Ignore" };
                _dontShowCheckBox = false;
                _nfsaButton = false;
                mainPanel.Width = Convert.ToInt32(_width);
                mainPanel.Height = Convert.ToInt32(this.Height * 0.7);
                mainPanel.Location = new Point(0, 0);
                mainPanel.Visible = true;
            }

            // Integer division keeps a fifth of the scrollbar width, e.g. Width 568 and scrollbar
            // 17 give 568 - 17 + 3 = 554.
            mainPanel.Width = Convert.ToInt32(this.Width) - SystemInformation.VerticalScrollBarWidth + SystemInformation.VerticalScrollBarWidth / 5;

            maxHeight = mainPanel.Height;

            // Dictionary order decides display order: each entry adds a title label, then its text
            // box below it.
            foreach (var item in titleAndDescription)
            {
                location = AddLableToForm(item.Key, location, _buttons.Count);

                string name = "txtCeilingPocket";
                if (formName == "More Info")
                {
                    // More Info descriptions are shown as references, prefixed with "REF: ".
                    location = AddNewRichTextBoxToForm("REF: " + item.Value, location, name, _buttons.Count);
                }
                else
                {
                    // A null description becomes an empty string before justification.
                    location = AddNewRichTextBoxToForm(item.Value ?? "", location, name, _buttons.Count);
                }
                // The panel follows the content plus 30 px but never exceeds maxHeight, e.g.
                // content ending at 180 gives 210, while content ending at 400 with a 294 cap
                // gives 294; AutoScroll lets longer content scroll.
                mainPanel.Height = Math.Min(location.Y + 30, maxHeight);
            }

            // Only the divider's Location is used here, to fix where the buttons start: 1 + 7 = 8
            // px below the panel's bottom.
            Panel divider = new Panel();
            divider.Width = this.Width;
            divider.Height = 1;
            divider.BackColor = Color.White;
            // One-caption forms reuse the designer's singleButton; two-caption forms build Apply
            // and a second button side by side.
            if (_buttons.Count == 1)
            {             
                divider.Location = new Point(0, mainPanel.Location.Y + mainPanel.Height + mainPanel.Location.Y);
                singleButton.Visible = true;
                // singleBtn returns a point at the button's top, so the checkbox lines up with it.
                location = singleBtn(new Point(location.X, divider.Location.Y + divider.Height + 7));

                if (_dontShowCheckBox)
                {
                    createDontShowAgain(location);

                }
                else if (_nfsaButton)
                {
                    createSecondFormButton(location);
                }

                // Moves the cursor 1.5 button heights down; for the 42 px button that is 42 + 21 =
                // 63.
                location = new Point(location.X, location.Y + singleButton.Height + Convert.ToInt32((singleButton.Height * 0.5)));

            }
            else
            {
                divider.Location = new Point(0, mainPanel.Location.Y + mainPanel.Height + mainPanel.Location.Y);
                // ApplyBtn returns its own right edge at the same Y, and DontApplyBtn places the
                // second button exactly there.
                location = ApplyBtn(new Point(location.X, divider.Location.Y + divider.Height + 7), _buttons);

                if (_dontShowCheckBox)
                {
                    createDontShowAgain(location);
                }
                else if (_nfsaButton)
                {
                    createSecondFormButton(location);
                }

                // Returns a Y 60 px lower (a 40 px button plus half its height), which sizes the
                // form below.
                location = DontApplyBtn(location, _buttons);
            }

            this.AutoSize = true;
            // The form ends 30 px below the final cursor Y.
            this.Height = location.Y + 30;
            this.AutoSize = false;
        }

        private void InformationForm_Load(object sender, EventArgs e)
        {
            maxHeight = this.Height;

        }

        /// <summary>
        /// The title label is 70% of the panel width and the returned point is 7 px below it.
        /// </summary>
        private Point AddLableToForm(string title, Point location, int cnt)
        {
            //Gets widths from main panel
            Font font = new Font("Arial", 11, FontStyle.Bold | FontStyle.Underline);
            int locationSpacing = 7;

            Label lbl = new Label();
            lbl.BackColor = Color.Transparent;
            lbl.Font = font;
            lbl.Text = title;
            lbl.Width = Convert.ToInt32(mainPanel.Width * 0.7);
            lbl.Location = location;
            lbl.ForeColor = Color.FromArgb(111, 178, 229);

            mainPanel.Controls.Add(lbl);

            return new Point(location.X, location.Y + lbl.Height + locationSpacing);
        }

        /// <summary>
        /// The message is justified to the box width, its wrapped height is measured, and the box
        /// is made 15 px taller than that. The next cursor is another 15 px lower, e.g. a 60 px
        /// measure gives a 75 px box and a cursor 90 px down.
        /// </summary>
        private Point AddNewRichTextBoxToForm(string message, Point location, string name, int cnt)
        {
            //Gets widths from main panel
            Font font = new Font("Arial", 11);
            int locationSpacing = 15;

            // BackColor copies the form's colour, which the constructor already set to the blue
            // accent.
            var rtb = new TransparentRichTextBox()
            {                
                Location = location,
                Name = name,
                BorderStyle = BorderStyle.None,
                BackColor = this.BackColor,
                ReadOnly = true,
                Width = Convert.ToInt32(mainPanel.Width * 0.95),
                Font = font,
                ForeColor = Color.FromArgb(21, 87, 138),
            };
            rtb.Text = Justifier.JustifyParagraph(message, font, Convert.ToInt32(rtb.Width));

            // WordBreak with the client size as the bound makes the measure count wrapped lines,
            // not one long line.
            Size size = TextRenderer.MeasureText(rtb.Text, font, rtb.ClientSize, TextFormatFlags.WordBreak | TextFormatFlags.TextBoxControl);
            rtb.Height = size.Height + locationSpacing;

            mainPanel.Controls.Add(rtb);

            return new Point(location.X, location.Y + rtb.Height + locationSpacing);
        }

        /// <summary>
        /// Handles the Apply, second and single buttons by Name. "btnApply" counts as apply, and so
        /// does "singleButton" only on the Pendent form. Any other click, such as Ignore or the
        /// More Info single button, stores false in the setting and leaves Apply unchanged.
        /// </summary>
        private void Button_Click(object sender, EventArgs e)
        {
            Button btn = sender as Button;

            if (btn.Name == "btnApply")
            {
                Apply = true;
                Properties.Settings.Default.ApplyButton = true;
            }
            else if (btn.Name == "singleButton" && this.Text == "Pendent Sprinkler Required")
            {
                Apply = true;
                Properties.Settings.Default.ApplyButton = true;
            }
            else
            {
                Properties.Settings.Default.ApplyButton = false;
            }

            // The setting is saved on every click, before the form closes.
            Properties.Settings.Default.Save();
            Close();
        }

        private Point ApplyBtn(Point location, List<string> lst)
        {
            Button btn = new Button();
            btn.FlatAppearance.BorderColor = Color.FromArgb(73, 89, 116);
            Font font = new Font("Arial", 10, FontStyle.Bold);

            btn.Name = "btnApply";
            btn.Text = lst[0];
            btn.Font = font;
            btn.BackColor = Color.SteelBlue;
            btn.Height = 40;
            btn.Width = 100;
            // Apply spans _width-220 to _width-120, so the second button, placed at its right
            // edge, ends 20 px short of _width.
            btn.Location = new Point(_width - 220, location.Y);
            Controls.Add(btn);
            btn.Click += Button_Click;

            location = new Point(btn.Location.X + btn.Width, btn.Location.Y);

            return location;
        }

        private Point DontApplyBtn(Point location, List<string> lst)
        {
            Button btn = new Button();
            btn.FlatAppearance.BorderColor = Color.FromArgb(73, 89, 116);
            btn.Name = "btnDontApply";
            // Needs a second caption; only two-caption forms call this.
            btn.Text = lst[1];
            btn.BackColor = Color.SteelBlue;
            btn.Height = 40;
            btn.Width = 100;
            Font font = new Font("Arial", 10, FontStyle.Bold);
            btn.Font = font;

            btn.Location = location;
            Controls.Add(btn);
            btn.Click += Button_Click;

            location = new Point(location.X, btn.Location.Y + btn.Height + Convert.ToInt32(btn.Height * 0.5));
            return location;
        }

        private Point singleBtn(Point location)
        {
            int spacing = 15;

            // With DialogResult OK, a click also closes a modally shown form with OK, as well as
            // running Button_Click.
            singleButton.DialogResult = System.Windows.Forms.DialogResult.OK;
            singleButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            singleButton.Image = Properties.Resources.button;
            singleButton.Name = "singleButton";
            singleButton.Size = new System.Drawing.Size(42, 42);
            singleButton.UseVisualStyleBackColor = true;
            singleButton.FlatAppearance.BorderSize = 0;
            // A zero-alpha border colour with a zero border size leaves only the image visible.
            singleButton.FlatAppearance.BorderColor = Color.FromArgb(0, 255, 255, 255);

            // Right-aligned, 30 px in from the form width.
            singleButton.Location = new Point(_width - singleButton.Width - 30, location.Y);
            Controls.Add(singleButton);

            location = new Point(location.X, singleButton.Location.Y + singleButton.Height + spacing);
            // Replaces the previous value, so the returned Y is the button's top, not the space
            // below it.
            location = new Point(location.X, singleButton.Location.Y);
            singleButton.Click += Button_Click;

            return location;
        }

        private void createDontShowAgain(Point location)
        {
            CheckBox dontShow = new CheckBox();
            Font font = new Font("Arial", 10, FontStyle.Bold);
            dontShow.Text = "Don't Show Again";
            dontShow.AutoSize = true;
            dontShow.BackColor = Color.Transparent;
            // Placed at the cursor X, 5 px below the given Y, beside the buttons.
            dontShow.Location = new Point(location.X, location.Y + 5);
            Controls.Add(dontShow);
            dontShow.CheckedChanged += dontShow_Checked;
        }

        private void createSecondFormButton(Point location)
        {
            Button btn = new Button();
            btn.FlatAppearance.BorderColor = Color.FromArgb(73, 89, 116);
            Font font = new Font("Arial", 10, FontStyle.Bold);
            // Shares the Apply name but is wired to secondFormButton_Click, not Button_Click.
            btn.Name = "btnApply";
            btn.Text = "NFSA Resources";
            btn.Font = font;
            btn.BackColor = Color.SteelBlue;
            btn.Height = 40;
            btn.Width = 100;
            btn.Location = new Point(5, location.Y);
            btn.Click += secondFormButton_Click;
            Controls.Add(btn);
        }

        private void secondFormButton_Click(object sender, EventArgs e)
        {
            // Opens NFSAinfo modally; this form stays open under it.
            NFSAinfo secondForm = new NFSAinfo();
            secondForm.ShowDialog();

        }

        private void dontShow_Checked(object sender, EventArgs e)
        {
            // Writes the checkbox state straight into the shared flag on every toggle, so
            // unchecking clears it again.
            InputData.DontShowBasePendentRequirement = (sender as CheckBox).Checked;
        }

        private void mainPanel_Scroll(object sender, ScrollEventArgs e)
        {

        }

        private void Panel1_MouseWheel(object sender, MouseEventArgs e)
        {

        }

        /// <summary>
        /// Escape closes without Button_Click, so Apply and the saved ApplyButton setting stay as
        /// they were.
        /// </summary>
        private void CeilingPocketForm_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                Close();
            }
        }
    }
}
