/*
 * Builds an information dialog at runtime from a title and a dictionary of headings and texts. The
 * constructor starts at (10, 5) and stacks controls inside the scrollable mainPanel, advancing a
 * Point past each control it adds. It adds a bold nfpaRef label, then an underlined heading and a
 * read-only ExRichTextBox for each dictionary entry. mainPanel grows with its content up to
 * maxHeight. Below it come a separator line and a button row whose layout depends on the number of
 * _buttons captions. The form height is then fitted to the last position. Buttons and the Escape
 * key close the form. ExRichTextBox refuses focus and resets its selection on right-click.
 */
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Design_Assistant
{
    public partial class InformationForm : Form
    {
        public bool? Apply { get; set; }

        /// <summary>
        /// Mirrors the "Don't Show Again" checkbox; it changes only if that checkbox was created.
        /// </summary>
        public bool DontShowAgain { get; private set; }
        private int _width { get; set; }
        private bool _dontShowCheckBox { get; set; }
        /// <summary>
        /// Button captions; a single entry selects the Close-button layout, and otherwise entries 0
        /// and 1 label the two buttons.
        /// </summary>
        private List<string> _buttons;
        private bool _nfsaButton;

        /// <summary>
        /// Upper limit for mainPanel's height; content beyond it is reached through AutoScroll.
        /// </summary>
        private int maxHeight;

        public InformationForm(string formName, Dictionary<string,string> titleAndDescription, System.Drawing.Icon icon, string nfpaRef)
        {
            InitializeComponent();
            // Lets the form's KeyDown handler see Escape before the focused child control.
            KeyPreview = true;
            Text = formName;
            // Snapshot of the designer width, used later to right-align the buttons.
            _width = Width;

            //add a line at the top
            Panel topLine = new Panel();
            topLine.Width = Width;
            topLine.Height = 2;
            topLine.BackColor = Color.FromArgb(21, 87, 138);
            Controls.Add(topLine);

            this.Icon = icon;
            BackColor = Color.FromArgb(21, 87, 138);
            mainPanel.BackColor = Color.WhiteSmoke;
            FormBorderStyle = FormBorderStyle.FixedSingle;
            MaximizeBox = false;

            var location = new Point(10, 5);
            mainPanel.Visible = false;
            _buttons = new List<string> { "Apply" };
            _dontShowCheckBox = false;

            //width of mainPanel
            mainPanel.Width = System.Convert.ToInt32(_width * 1.1);
            // The cap is 70% of the form height taken at this point, e.g. a height of 420 gives
            // 294.
            mainPanel.Height = System.Convert.ToInt32(Height * 0.7);
            mainPanel.Location = new Point(0, 0);        
            mainPanel.Visible = true;
            // Overrides the width set above: e.g. Width 351 with a 17-pixel scroll bar gives 351 -
            // 17 + 3 = 337 (integer division of 17 / 5).
            mainPanel.Width = System.Convert.ToInt32(Width) - SystemInformation.VerticalScrollBarWidth + SystemInformation.VerticalScrollBarWidth / 5;
            maxHeight = mainPanel.Height;

            // The reference text comes first, in bold but without underline.
            location = AddLableToForm(nfpaRef, location, false); 

            foreach (var item in titleAndDescription)
            {
                location = AddLableToForm(item.Key, location, true);
                // Every text box gets this same name.
                string textBoxName = "txtCeilingPocket";
                location = AddNewRichTextBoxToForm(item.Value, location, textBoxName, _buttons.Count);
                // e.g. a last position of Y 200 gives 230, while Y 500 with a cap of 294 gives 294
                // and a scrolling panel.
                mainPanel.Height = System.Math.Min(location.Y + 30, maxHeight);
            }

            Panel grayLine = new Panel();
            grayLine.Width = Width;
            grayLine.Height = 1;
            grayLine.BackColor = Color.White;
            if (_buttons.Count == 1)
            {
                // mainPanel's Location.Y is 0, so this places the line directly below the panel.
                grayLine.Location = new Point(0, mainPanel.Location.Y + mainPanel.Height + mainPanel.Location.Y); //set its location below richtext box
                singleButton.Visible = true;
                // singleBtn returns the Y of the button's top, so the optional checkbox or NFSA
                // button lines up with the button row.
                location = singleBtn(new Point(location.X, grayLine.Location.Y + grayLine.Height + 7));
                if (_dontShowCheckBox)
                {
                    createDontShowAgain(location);
                }
                else if (_nfsaButton)
                {
                    createNFSAButton(location);
                }
                // Moves below the button by 1.5 times its height: 40 + 20 = 60 pixels.
                location = new Point(location.X, location.Y + singleButton.Height + System.Convert.ToInt32(singleButton.Height * 0.5));
            }
            else
            {
                grayLine.Location = new Point(0, mainPanel.Location.Y + mainPanel.Height + mainPanel.Location.Y); //set its location below richtext box
                location = ApplyBtn(new Point(location.X, grayLine.Location.Y + grayLine.Height + 7), _buttons);
                if (_dontShowCheckBox)
                {
                    createDontShowAgain(location);
                }
                else if (_nfsaButton)
                {
                    createNFSAButton(location);
                }
                location = DontApplyBtn(location, _buttons);
            }

            // e.g. a final Y of 400 makes the form 430 high.
            Height = location.Y + 30;  //depends on length of richtextbox heights
        }

        private void InformationForm_Load(object sender, System.EventArgs e)
        {
            maxHeight = this.Height;
        }

        /// <summary>
        /// The label spans 70% of the panel width; the returned point is the label height plus 7
        /// pixels lower.
        /// </summary>
        private Point AddLableToForm(string title, Point location, bool underLine)
        {
            Font drawFont;

            if (underLine)
            {
                drawFont = new Font("Arial", 11, FontStyle.Underline | FontStyle.Bold);
            }
            else
            {
                drawFont = new Font("Arial", 11, FontStyle.Bold);
            }
            var distance = 7;
            var lbl = new Label();
            lbl.BackColor = Color.Transparent;
            lbl.Font = drawFont;
            lbl.Text = title;
            lbl.Width = System.Convert.ToInt32(mainPanel.Width * 0.7);
            lbl.Location = location;
            lbl.ForeColor = Color.FromArgb(111, 178, 229);
            mainPanel.Controls.Add(lbl);
            return new Point(location.X, location.Y + lbl.Height + distance);
        }

        /// <summary>
        /// The height is measured with word wrapping at the box's client width, so the whole text
        /// shows without its own scroll bar, plus 15 pixels of padding.
        /// </summary>
        private Point AddNewRichTextBoxToForm(string message, Point location, string name, int cnt)
        {
            Font drawFont = new Font("Arial", 11);
            var distance = 15;
            var rch = new ExRichTextBox();
            rch.Location = location;
            rch.Name = name;
            rch.BorderStyle = BorderStyle.None;
            rch.BackColor = Color.WhiteSmoke;
            rch.ReadOnly = true;
            // e.g. panel width 337, X 10 and scroll bar 17 give 337 - 20 - 17 = 300.
            rch.Width = System.Convert.ToInt32(mainPanel.Width - 2 * location.X - SystemInformation.VerticalScrollBarWidth);
            rch.Font = drawFont;
            rch.ForeColor = Color.FromArgb(21, 87, 138);
            rch.Text = message;
            
            System.Drawing.Size labelSize = TextRenderer.MeasureText(rch.Text, drawFont, rch.ClientSize, TextFormatFlags.TextBoxControl | TextFormatFlags.WordBreak);
            rch.Height = labelSize.Height + distance;

            mainPanel.Controls.Add(rch);
            return new Point(location.X, location.Y + rch.Height + distance);
        }

        private void Button_Click(object sender, System.EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Placed 220 pixels left of the form's right edge; the returned point is the button's
        /// right edge on the same row, where DontApplyBtn places the second button.
        /// </summary>
        private Point ApplyBtn(Point location, List<string> lst)
        {
            Button btnCancel = new Button();
            btnCancel.FlatAppearance.BorderColor = Color.FromArgb(73, 89, 116);
            Font drawFont = new Font("Arial", 10, FontStyle.Bold);
            btnCancel.Name = "btnApply";
            btnCancel.Text = lst[0];
            btnCancel.Font = drawFont;
            btnCancel.BackColor = Color.SteelBlue;
            btnCancel.Height = 40;
            btnCancel.Width = 100;
            btnCancel.Location = new Point(_width - 220, location.Y);
            Controls.Add(btnCancel);
            btnCancel.Click += new System.EventHandler(this.Button_Click);
            location = new Point(btnCancel.Location.X + btnCancel.Width, btnCancel.Location.Y);
            return location;
        }

        /// <summary>
        /// The returned point lies below the button by 1.5 times its height, where the form height
        /// is then measured.
        /// </summary>
        private Point DontApplyBtn(Point location, List<string> lst)
        {
            Button btnCancel = new Button();
            btnCancel.FlatAppearance.BorderColor = Color.FromArgb(73, 89, 116);
            btnCancel.Name = "btnDontApply";
            btnCancel.Text = lst[1];
            btnCancel.BackColor = Color.SteelBlue;
            btnCancel.Height = 40;
            btnCancel.Width = 100;
            Font drawFont = new Font("Arial", 10, FontStyle.Bold);
            btnCancel.Font = drawFont;
            btnCancel.Location = location;
            Controls.Add(btnCancel);
            btnCancel.Click += new System.EventHandler(this.Button_Click);
            location = new Point(location.X, btnCancel.Location.Y + btnCancel.Height + System.Convert.ToInt32(btnCancel.Height * 0.5));
            return location;
        }

        /// <summary>
        /// DialogResult OK makes ShowDialog return OK when this button is clicked; the button is
        /// right-aligned 30 pixels from the edge.
        /// </summary>
        private Point singleBtn(Point location)
        {
            var distance = 15;
            singleButton.DialogResult = DialogResult.OK;
            singleButton.Name = "singleButton";
            // The later Height and Width settings override this size, leaving the button 100 by
            // 40.
            singleButton.Size = new System.Drawing.Size(42, 42);        
            singleButton.UseVisualStyleBackColor = true;
            singleButton.Text = "Close";
            singleButton.BackColor = Color.SteelBlue;
            singleButton.Height = 40;
            singleButton.Width = 100;
            singleButton.Font = new Font("Arial", 10, FontStyle.Bold);
            singleButton.ForeColor = Color.White;
            singleButton.FlatAppearance.BorderColor = Color.FromArgb(73, 89, 116);
            singleButton.Location = new Point(_width - singleButton.Width - 30, location.Y);
            Controls.Add(singleButton);
            location = new Point(location.X, singleButton.Location.Y + singleButton.Height + distance);
            // Replaces the value computed on the line above, so the caller receives the button's
            // top edge.
            location = new Point(location.X, singleButton.Location.Y);
            singleButton.Click += new System.EventHandler(this.Button_Click);
            return location;
        }

        private void createDontShowAgain(Point location)
        {
            var dontShow = new CheckBox();
            Font drawFont = new Font("Arial", 10, FontStyle.Bold);
            dontShow.Text = "Don't Show Again";
            dontShow.AutoSize = true;
            dontShow.BackColor = Color.Transparent;
            // Sits at the row's X, 5 pixels below the top of the button row.
            dontShow.Location = new Point(location.X, location.Y + 5);
            Controls.Add(dontShow);
            dontShow.CheckedChanged += new System.EventHandler(this.dontShow_Checked);
        }

        private void createNFSAButton(Point location)
        {
            var NFSAButton = new Button();
            NFSAButton.FlatAppearance.BorderColor = Color.FromArgb(73, 89, 116);
            Font drawFont = new Font("Arial", 10, FontStyle.Bold);
            NFSAButton.Name = "btnApply";
            NFSAButton.Text = "NFSA Resources";
            NFSAButton.Font = drawFont;
            NFSAButton.BackColor = Color.SteelBlue;
            NFSAButton.Height = 40;
            NFSAButton.Width = 100;
            // Anchored 5 pixels from the form's left edge on the button row.
            NFSAButton.Location = new Point(5, location.Y);
            NFSAButton.Click += new System.EventHandler(createNFSAButton_Click);
            Controls.Add(NFSAButton);
        }

        private void createNFSAButton_Click(object sender, System.EventArgs e)
        {

        }

        private void dontShow_Checked(object sender, System.EventArgs e)
        {
            CheckBox dontShow = sender as CheckBox;
            this.DontShowAgain = dontShow.Checked;
        }
        
        private void mainPanel_Scroll(object sender, System.Windows.Forms.ScrollEventArgs e)
        {

        }

        private void Panel1_MouseWheel(object sender, System.Windows.Forms.MouseEventArgs e)
        {
        }

        /// <summary>
        /// Wired to KeyDown in the designer code; it works for any focused control because
        /// KeyPreview is on.
        /// </summary>
        private void CeilingPocketForm_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            if (e.KeyCode == System.Windows.Forms.Keys.Escape)
            {
                this.Close();
            }
        }
    }

    /// <summary>
    /// Read-only display box that cannot take keyboard focus unless Selectable is set.
    /// </summary>
    public class ExRichTextBox : RichTextBox
    {
        /// <summary>
        /// Standard Win32 message ids for gaining and losing focus.
        /// </summary>
        private const int WM_SETFOCUS = 0x0007;
        private const int WM_KILLFOCUS = 0x0008;

        public ExRichTextBox()
        {
            this.Selectable = false;
        }

        [System.ComponentModel.DefaultValue(false)]
        public bool Selectable { get; set; }

        protected override void WndProc(ref Message m)
        {
            // Turning a focus gain into a focus loss keeps the caret hidden and the text
            // unselectable.
            if (m.Msg == WM_SETFOCUS && !this.Selectable)
                m.Msg = WM_KILLFOCUS;
            base.WndProc(ref m);
        }

        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                // A right-click moves the caret to the end with an empty selection, both before
                // and after the base handling.
                this.SelectionStart = this.Text.Length;
                this.SelectionLength = 0;
            }
            base.OnMouseDown(e);
        }

        protected override void OnMouseUp(MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Right)
            {
                this.SelectionStart = this.Text.Length;
                this.SelectionLength = 0;
            }
            base.OnMouseUp(e);
        }
    }


}
