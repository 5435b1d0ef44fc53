/*
 * A dialog where the user picks a unit, an optional line weight and one drawing action. An action
 * button stores the action and settings in InputData, saves unit and line weight to the
 * application settings, sets Ok and hides the form so that ShowDialog returns to the caller. Saved
 * settings are loaded back when the form opens, and the settings group box is custom painted.
 */
using Autodesk.AutoCAD.DatabaseServices;
using GardaVik.Objects;
using PelnoFen;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace DefineLayout
{
    public partial class DefineLayoutForm : Form
    {

        #region Group box color change
        /// <summary>
        /// Wired to the settings group box in the constructor; draws it with the blue caption and
        /// steel blue border.
        /// </summary>
        private void blueGroupBox_Paint(object sender, PaintEventArgs e)
        {
            GroupBox box = sender as GroupBox;
            DrawGroupBox(box, e.Graphics, Color.FromArgb(21, 87, 138), Color.SteelBlue);
        }
        /// <summary>
        /// Repaints the whole box by hand: clears it to the form's back color, draws the caption at
        /// the left padding, then draws the border with a gap in the top edge where the caption
        /// sits.
        /// </summary>
        private void DrawGroupBox(GroupBox box, Graphics g, Color textColor, Color borderColor)
        {
            if (box != null)
            {
                Brush textBrush = new SolidBrush(textColor);
                Brush borderBrush = new SolidBrush(borderColor);
                Pen borderPen = new Pen(borderBrush);
                SizeF strSize = g.MeasureString(box.Text, box.Font);
                // The border starts half a caption height down so the top edge runs through the
                // text middle; for example, a 16 px caption in the 221 by 75 box gives a rectangle
                // at y 8 of width 220 and height 66, so the bottom line lies at y 74.
                Rectangle rect = new Rectangle(box.ClientRectangle.X, box.ClientRectangle.Y + (int)(strSize.Height / 2), box.ClientRectangle.Width - 1, box.ClientRectangle.Height - (int)(strSize.Height / 2) - 1);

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
                g.DrawLine(borderPen, new Point(rect.X + box.Padding.Left + (int)strSize.Width, rect.Y), new Point(rect.X + rect.Width, rect.Y));
            }
        }
        #endregion
        /// <summary>
        /// Set true by an action button and false by Esc; the command reads it after ShowDialog
        /// returns to decide whether to go on.
        /// </summary>
        public bool Ok { get; set; }
        /// <summary>
        /// Initializing the form
        /// </summary>
        public DefineLayoutForm()
        {
            InitializeComponent();
            KeyPreview = true;
            // Custom painting replaces the default group box look so the caption and border take
            // the blue colors.
            groupBox1.Paint += new PaintEventHandler(blueGroupBox_Paint);

            // setting default options
            if (DefineLayout.Properties.Settings.Default.Unit == (int)Enums.Unit.Metric)
            {
                // Only a first guess; the Load handler applies the saved unit again once the form
                // is shown.
                rdnMetric.Checked = true;
            }
            else
            {
                rdnImperial.Checked = true;
            }
        }
        #region Setting Input Data
        /// <summary>
        /// Pushes the current choices into InputData for the command, then saves unit and line
        /// weight so the next dialog opens with them.
        /// </summary>
        public void SetData()
        {
            // set unit
            InputData.Unit = rdnImperial.Checked ? Enums.Unit.Imperial : Enums.Unit.Metric;
            if (chBoxUseLineweight.Checked)
            {
                // If the combo text does not parse, the out value is the enum's default and that
                // is what gets stored.
                Enum.TryParse(LineWeightCombo.Text, out LineWeight lineweight);
                InputData.UsetLineWeight = true;
                InputData.LineWeight = lineweight;
            }
            else
                InputData.UsetLineWeight = false;
            // Saving Eettings
            if (rdnMetric.Checked)
            {
                DefineLayout.Properties.Settings.Default.Unit = (int)Enums.Unit.Metric;
            }
            else
            {
                DefineLayout.Properties.Settings.Default.Unit = (int)Enums.Unit.Imperial;
            }

            if (chBoxUseLineweight.Checked)
            {
                DefineLayout.Properties.Settings.Default.UseLineWeight = true;
                // With no selected item, the previously saved line weight name is kept.
                if (LineWeightCombo.SelectedItem != null)
                    DefineLayout.Properties.Settings.Default.LineWeight = LineWeightCombo.SelectedItem.ToString();
            }
            else
                DefineLayout.Properties.Settings.Default.UseLineWeight = false;
            // Persists the settings across sessions; without it the choices would last only until
            // the application closes.
            DefineLayout.Properties.Settings.Default.Save();
        }
        #endregion

        /// <summary>
        /// Applying settings 
        /// </summary>
        private void RoomInputsForm_Load(object sender, EventArgs e)
        {
            // Starts unchecked; the saved flag is applied last, after the combo has its items and
            // selection.
            chBoxUseLineweight.Checked = false;
            // Line on top of the form
            Panel panel = new Panel();
            panel.Location = new Point(0, 0);
            panel.Width = Width;
            panel.Height = 1;
            panel.BackColor = Color.FromArgb(21, 87, 138);
            Controls.Add(panel);
            // The four entries removed here are the By-style weights, leaving only explicit
            // weights in the combo.
            var list = FormPopulator.LineWeights;
            list.Remove("ByDIPs");
            list.Remove("ByLineWeightDefault");
            list.Remove("ByBlock");
            list.Remove("ByLayer");
            LineWeightCombo.DataSource = list;
            // Applying settings
            switch (DefineLayout.Properties.Settings.Default.Unit)
            {
                case (int)Enums.Unit.Metric:
                    rdnMetric.Checked = true;
                    rdnImperial.Checked = false;
                    break;
                case (int)Enums.Unit.Imperial:
                    rdnMetric.Checked = false;
                    rdnImperial.Checked = true;
                    break;
            }
            // An empty saved value falls back to LineWeight040, so the combo always starts with a
            // selection.
            if (DefineLayout.Properties.Settings.Default.LineWeight.ToString() == "")
            {
                LineWeightCombo.SelectedItem = "LineWeight040";
            }
            else
                LineWeightCombo.SelectedItem = DefineLayout.Properties.Settings.Default.LineWeight;
            chBoxUseLineweight.Checked = DefineLayout.Properties.Settings.Default.UseLineWeight;
        }

        /// <summary>
        /// When user clicks the ok button process user  choice
        /// </summary>
        private void btnInsertObject_Click(object sender, EventArgs e)
        {
            Ok = true;
            // The sender's Name picks the action; an unknown name leaves the earlier
            // ButtonHandlerResult in InputData.
            switch ((sender as Button).Name)
            {
                case "btnWallsAndSoffit":
                    InputData.ButtonHandlerResult = ButtonHandlerResult.WallsAndSoffit;
                    break;
                case "btnDrawBeams":
                    InputData.ButtonHandlerResult = ButtonHandlerResult.DrawLineBeam;
                    break;
                case "btnSelectBeams":
                    InputData.ButtonHandlerResult = ButtonHandlerResult.SelectBeams;
                    break;
                case "btnDrawColumn":
                    InputData.ButtonHandlerResult = ButtonHandlerResult.DrawColumns;
                    break;
                case "btnSelectColumn":
                    InputData.ButtonHandlerResult = ButtonHandlerResult.SelectColumns;
                    break;
                default:
                    break;
            }
            SetData();
            // Hiding ends the modal ShowDialog while keeping the form object, so the caller can
            // still read Ok.
            Hide();
        }
        /// <summary>
        /// Cancel the form if Esc key is pressed, Or cancel the command and close this form
        /// </summary>
        private void SprinklerLayoutForm_KeyDown(object sender, KeyEventArgs e)
        {
            // KeyPreview lets the form see Esc even when a child control has focus.
            if (e.KeyCode == Keys.Escape)
            {
                Ok = false;
                Close();
            }

        }

        /// <summary>
        /// The combo is usable only while line weight is in use, matching how SetData ignores it
        /// when unchecked.
        /// </summary>
        private void chBoxUseLineweight_CheckedChanged(object sender, EventArgs e)
        {
            if (chBoxUseLineweight.Checked)
                LineWeightCombo.Enabled = true;
            else
                LineWeightCombo.Enabled = false;
        }

        /// <summary>
        /// Draws objects straight from the open dialog; it neither sets Ok nor hides the form, and
        /// the unit it sets is not saved.
        /// </summary>
        private void btnSelectObjects_Click(object sender, EventArgs e)
        {
            InputData.Unit = rdnImperial.Checked ? Enums.Unit.Imperial : Enums.Unit.Metric;
            new ObjectsDefiner(InputData.Unit).CreateObjects();
        }
    }
}
