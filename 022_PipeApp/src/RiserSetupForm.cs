/*
 * Collects the settings for one pipe connection (unit, connection type, riser length, diameter,
 * optional pressure drop or equivalent length, rotation and text height), restores them from the
 * application settings when the form loads, and on Done validates them into the static InputData
 * before saving them back. Load reads the saved settings, which sets radio buttons and so fires
 * the unit and type handlers; it then calls the type handler once more so the pressure and
 * equivalent-length fields match the chosen type. The caller reads OK after the form closes to
 * know whether InputData was filled.
 */
using PelnoFen;
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using PipeApp.Properties;
using Unit = PelnoFen.Enums.Unit;


namespace PipeApp
{
    public partial class RiserSetupForm : Form
    {
        /// <summary>
        /// Stays false unless Done passes validation, so closing with Escape or the window button
        /// reports a cancel.
        /// </summary>
        public bool OK = false;
        public RiserSetupForm()
        {
            InitializeComponent();
        }

        private void RiserSetupForm_Load(object sender, EventArgs e)
        {
            // Settings are applied before the paint handlers are attached and before the type sync
            // below, so the sync sees the restored connection type.
            ReadPreviousSetting();
            UnitGroupBox.Paint += blueGroupBox_Paint;
            riserTypeGroupBox.Paint += blueGroupBox_Paint;
            riserLenghtGroupBox.Paint += blueGroupBox_Paint;
            // Called directly because restoring a type that is already checked raises no
            // CheckedChanged, which would leave the pressure and equivalent-length fields in their
            // designer state.
            typesRadioButton_CheckedChanged(this, EventArgs.Empty);

        }
        private void blueGroupBox_Paint(object sender, PaintEventArgs e)
        {
            var g = sender as GroupBox;
            DrawGroupBox(g, e.Graphics, Color.FromArgb(21, 87, 138), Color.SteelBlue);

        }

        /// <summary>
        /// Draws the caption at the left padding and a border whose top edge runs through the
        /// middle of the caption. For example, with a caption 16 units high the rectangle starts 8
        /// units down, and the top edge is split into two segments with a gap as wide as the
        /// caption so the line does not strike through the text. Does nothing when the sender is
        /// not a GroupBox.
        /// </summary>
        private void DrawGroupBox(GroupBox box, Graphics g, Color textColor, Color borderColor)
        {
            if (box != null)
            {
                Brush textBrush = new SolidBrush(textColor);
                Brush borderBrush = new SolidBrush(borderColor);
                Pen borderPen = new Pen(borderBrush);
                SizeF strSize = g.MeasureString(box.Text, box.Font);
                Rectangle rect = new Rectangle(box.ClientRectangle.X,
                                               box.ClientRectangle.Y + (int)(strSize.Height / 2),
                                               box.ClientRectangle.Width - 1,
                                               box.ClientRectangle.Height - (int)(strSize.Height / 2) - 1);

                // Clear text and border
                g.Clear(BackColor);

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
        /// The up-down runs from -45 to 360 in steps of 45, and these two checks wrap the ends:
        /// stepping up from 315 gives 360, which becomes 0, and stepping down from 0 gives -45,
        /// which becomes 315. Setting Value here raises this handler again with the in-range value.
        /// </summary>
        private void rotationAngleUpDown_ValueChanged(object sender, EventArgs e)
        {
            if (rotationAngleUpDown.Value > 315)
            {
                rotationAngleUpDown.Value = 0;
            }
            else if (rotationAngleUpDown.Value < 0)
            {
                rotationAngleUpDown.Value = 315;
            }

            // Only the eight multiples of 45 have a preview image; any other value leaves the
            // current picture.
            switch (rotationAngleUpDown.Value)
            {
                case 0:
                    attsPictureBox.BackgroundImage = Resources._0;
                    break;
                case 45:
                    attsPictureBox.BackgroundImage = Resources._45;
                    break;
                case 90:
                    attsPictureBox.BackgroundImage = Resources._90;
                    break;
                case 135:
                    attsPictureBox.BackgroundImage = Resources._135;
                    break;
                case 180:
                    attsPictureBox.BackgroundImage = Resources._180;
                    break;
                case 225:
                    attsPictureBox.BackgroundImage = Resources._225;
                    break;
                case 270:
                    attsPictureBox.BackgroundImage = Resources._270;
                    break;
                case 315:
                    attsPictureBox.BackgroundImage = Resources._315;
                    break;
                default:
                    break;
            }


        }



        /// <summary>
        /// Input is validated first, so settings are saved and OK is set only when InputData was
        /// filled without error.
        /// </summary>
        private void btnDrawMain_Click(object sender, EventArgs e)
        {
            if (!setInputData())
            {
                return;
            }
            SetNewSetting();
            OK = true;
            this.Close();
        }
        private void ReadPreviousSetting()
        {
            // Any stored unit other than imperial is shown as metric.
            if (Properties.Settings.Default.Unit == (int)Unit.imperial)
            {
                imperialRadioButton.Checked = true;
            }
            else
            {
                metricRadioButton.Checked = true;
            }
            // Called directly because the unit may already be checked, in which case no event
            // fires, and the diameter list must be bound before the saved index below is applied.
            unitRadioButton_CheckedChanged(this, EventArgs.Empty);
            // An unknown stored value leaves the designer default, Riser Nipple, checked.
            switch (Properties.Settings.Default.ConnectionType)
            {
                case (int)ConnectionType.SPRIG:
                    sprigRadioButton.Checked = true;
                    break;
                case (int)ConnectionType.FH:
                    flexibleRadioButton.Checked = true;
                    break;
                case (int)ConnectionType.RN:
                    riserNippleRadioButton.Checked = true;
                    break;
                case (int)ConnectionType.DROP:
                    dropRadioButton.Checked = true;
                    break;
                default:
                    break;
            }
            riserLenghtTextBox.Text = Properties.Settings.Default.riserLenghtText;
            rotationAngleUpDown.Value = (decimal)Properties.Settings.Default.RotationAngle;
            // Must come after the unit handler has bound the diameter list, since a new DataSource
            // resets the selection; the index refers to the list of the saved unit.
            diameterComboBox.SelectedIndex = Properties.Settings.Default.DiameterComboIndex;
            TextHeightTxtBox.Text = Properties.Settings.Default.TextHeight;
            pressureTextBox.Text = Properties.Settings.Default.PressureDrop;
            eqvTextBox.Text = Settings.Default.EquivilantLenght;

        }
        private void SetNewSetting()
        {
            if (imperialRadioButton.Checked)
            {
                Properties.Settings.Default.Unit = ((int)Unit.imperial);
            }
            else
            {
                Properties.Settings.Default.Unit = ((int)Unit.metric);
            }

            // Any state not matched by the first three checks is stored as RN.
            if (sprigRadioButton.Checked)
                Properties.Settings.Default.ConnectionType = (int)ConnectionType.SPRIG;
            else if (dropRadioButton.Checked)
                Properties.Settings.Default.ConnectionType = (int)ConnectionType.DROP;
            else if (flexibleRadioButton.Checked)
                Properties.Settings.Default.ConnectionType = (int)ConnectionType.FH;
            else
                Properties.Settings.Default.ConnectionType = (int)ConnectionType.RN;
            Properties.Settings.Default.riserLenghtText = riserLenghtTextBox.Text;
            Properties.Settings.Default.RotationAngle = (int)(rotationAngleUpDown.Value);
            Properties.Settings.Default.DiameterComboIndex = diameterComboBox.SelectedIndex;
            Properties.Settings.Default.TextHeight = TextHeightTxtBox.Text;
            // Pressure drop and equivalent length are stored only when their boxes are enabled, so
            // the last values entered under Flexible Hose survive choosing another type.
            if (pressureTextBox.Enabled)
            {
                Properties.Settings.Default.PressureDrop = pressureTextBox.Text;
            }
            if (eqvTextBox.Enabled)
            {
                Settings.Default.EquivilantLenght = eqvTextBox.Text;
            }
            // Persists the values so the next ReadPreviousSetting restores them.
            Properties.Settings.Default.Save();

        }
        /// <summary>
        /// Returns false after showing a warning on the first field that does not parse, leaving
        /// InputData partly written; otherwise fills every InputData field and returns true.
        /// </summary>
        private bool setInputData()
        {

            // Cleared first so that for any type except Flexible Hose, whose boxes are disabled,
            // both values stay null.
            InputData.PressureDrop = null;
            InputData.EQ_Length = null;
            if (pressureTextBox.Enabled)
            {
                if (double.TryParse(pressureTextBox.Text, out double dbl000))
                    InputData.PressureDrop = dbl000;
                else
                {
                    MessageBox.Show("Please Input Valid Pressure Drop", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return false;
                }
            }
            if (eqvTextBox.Enabled)
            {
                if (double.TryParse(eqvTextBox.Text, out double dbl000))

                    InputData.EQ_Length = dbl000;

                else
                {
                    MessageBox.Show("Please Input Valid  Eqv. Length", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    return false;
                }


            }
            // An empty or unparsable riser length stops the whole submission here.
            if (double.TryParse(riserLenghtTextBox.Text, out double riserHeight))
            {
                InputData.TextHeight = riserHeight;
            }
            else
            {
                MessageBox.Show("Please Input Valid Riser Lenght", "WARNING", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return false;
            }

            InputData.Unit = imperialRadioButton.Checked ? Unit.imperial : Unit.metric;
            // Any state not matched by the first three checks is taken as SPRIG.
            if (riserNippleRadioButton.Checked)
                InputData.ConnectionType = ConnectionType.RN;
            else if (dropRadioButton.Checked)
                InputData.ConnectionType = ConnectionType.DROP;
            else if (flexibleRadioButton.Checked)
                InputData.ConnectionType = ConnectionType.FH;
            else
                InputData.ConnectionType = ConnectionType.SPRIG;
            InputData.ZConnectionSize = diameterComboBox.SelectedItem.ToString();
            // Degrees are converted to radians and rounded to two places, for example 90 gives
            // 1.5707… and then 1.57.
            InputData.RotationAngle = Math.Round(Convert.ToDouble(rotationAngleUpDown.Value) * (Math.PI / 180), 2);


            // A metric text height is multiplied by 25, so 5 becomes 125; an unparsable height
            // falls back to 1 without a warning.
            if (double.TryParse(TextHeightTxtBox.Text, out double tH))
            {
                if (InputData.Unit == Unit.metric)
                    tH = tH * 25;
                InputData.TextHeight = tH;
            }
            else
            {
                InputData.TextHeight = 1;
            }

            if (double.TryParse(riserLenghtTextBox.Text, out double dbl))
            {
                InputData.RiserLenght = dbl;

            }
            else
            {
                InputData.RiserLenght = 0;
            }
            return true;


        }

        /// <summary>
        /// Wired to both unit buttons, so one toggle runs this twice, once for the button losing
        /// its check and once for the one gaining it; both runs read the final state.
        /// </summary>
        private void unitRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            PelnoFen.Enums.Unit unit = imperialRadioButton.Checked ? Unit.imperial : Unit.metric;
            // Rebinding the list replaces the diameter choices with the sizes for the chosen unit
            // and resets the selection.
            diameterComboBox.DataSource = PipeData.GetSize(unit);
            // An empty or unparsable text height is replaced by 5, and a valid one is rewritten in
            // the form double.ToString produces.
            if (!double.TryParse(TextHeightTxtBox.Text, out double th))
            {
                th = 5.0;


            }
            TextHeightTxtBox.Text = th.ToString();
            riserLenghtUnitLabel.Text = unit == Unit.imperial ? "in" : "mm";
            pressureUnitLabel.Text = unit == Unit.imperial ? "PSI" : "bar";
            eqvUnitLabel.Text = unit == Unit.imperial ? "ft" : "mm";

        }

        /// <summary>
        /// Lets control keys such as Backspace through, accepts digits and a single decimal point,
        /// and blocks everything else; typing '.' into "1.5" is rejected because a point is already
        /// present.
        /// </summary>
        private void numberOnlyTextBox_KeyPress(object sender, KeyPressEventArgs e)
        {
            if (char.IsControl(e.KeyChar))
                return;
            if (char.IsDigit(e.KeyChar) || e.KeyChar == '.')
            {
                var textbox = sender as TextBox;
                if (e.KeyChar == '.' && textbox.Text.Contains("."))
                {
                    e.Handled = true;
                }
                return;
            }
            e.Handled = true;



        }

        /// <summary>
        /// Only Flexible Hose enables the pressure-drop and equivalent-length choices, and it
        /// selects pressure drop by default; other types disable and clear both.
        /// </summary>
        private void typesRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            if (flexibleRadioButton.Checked)
            {
                pressureRadioButton.Enabled = true;
                eqvRadioButton.Enabled = true;
                pressureRadioButton.Checked = true;
                eqvRadioButton.Checked = false;
            }
            else
            {
                pressureRadioButton.Enabled = false;
                eqvRadioButton.Enabled = false;
                pressureRadioButton.Checked = false;
                eqvRadioButton.Checked = false;
            }
            // Called directly because setting Checked to the value it already has raises no event,
            // and the text boxes must still follow the buttons.
            pressureRadioButton_CheckedChanged(this, EventArgs.Empty);
            eqvRadioButton_CheckedChanged(this, EventArgs.Empty);


        }

        /// <summary>
        /// Enables the pressure text box and its unit label only while this option is checked;
        /// setInputData and SetNewSetting use that Enabled state to decide whether to read the box.
        /// </summary>
        private void pressureRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            if (pressureRadioButton.Checked)
            {
                pressureTextBox.Enabled = true;
                pressureUnitLabel.Enabled = true;

            }
            else
            {
                pressureTextBox.Enabled = false;
                pressureUnitLabel.Enabled = false;

            }
        }

        /// <summary>
        /// Mirrors the pressure handler for the equivalent-length box and its unit label.
        /// </summary>
        private void eqvRadioButton_CheckedChanged(object sender, EventArgs e)
        {
            if (eqvRadioButton.Checked)
            {
                eqvTextBox.Enabled = true;
                eqvUnitLabel.Enabled = true;

            }
            else
            {
                eqvTextBox.Enabled = false;
                eqvUnitLabel.Enabled = false;

            }
        }

        private void riserLenghtGroupBox_Enter(object sender, EventArgs e)
        {

        }

        private void label4_Click(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Escape closes the form without validating or saving, leaving OK false; KeyPreview lets
        /// the form see the key before the focused control does.
        /// </summary>
        private void RiserSetupForm_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
                this.Close();
        }
    }
}
