/*
 * Collects a block selection plus a target color and layer, then passes the form itself with the
 * active document to ChangeBlkProperties. The constructor fills the layer list, and Load keeps the
 * color, layer and Apply controls disabled until a tree node is selected. Select Block hides the
 * form while a block is picked in the drawing and fills the tree from the result. Apply checks the
 * choices, gathers every checked node name into BlockNames and hands off. EntityColorIndex,
 * EntityLayer and the two UseXdata flags are the state the hand-off carries.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Autodesk.AutoCAD.DatabaseServices;
using PelnoFen;
using NSVLibUtils;
using Autodesk.AutoCAD.Colors;
using Autodesk.AutoCAD.ApplicationServices;
using Color = System.Drawing.Color;

namespace PlanPrep
{
    public partial class RetrieveColorLayerForm : Form
    {
        /// <summary>
        /// Set only in Apply, from checked nodes at every tree depth.
        /// </summary>
        public List<string> BlockNames;
        /// <summary>
        /// 256 means ByLayer, 0 means ByBlock, and any other value is the color dialog's
        /// ColorIndex; Load starts it at 256.
        /// </summary>
        public int EntityColorIndex { get; set; }
        public string EntityLayer { get; set; }
        public bool UseXdataLayer { get; set; }
        public bool UseXdataColor { get; set; }
        /// <summary>
        /// Becomes false only when Escape closes the form.
        /// </summary>
        public bool OK = true;
        public HashSet<string> FrozenLayers = new();
        public HashSet<string> OffLayers = new();
        private Label lbl = new(); // for drawing text "By Layer" and "By Block"
        /// <summary>
        /// The frozen and off sets replace the initial empty sets by reference, so the caller's
        /// sets are shared, not copied; layers are listed in the set's enumeration order.
        /// </summary>
        public RetrieveColorLayerForm(HashSet<string> layerNames, HashSet<string> frozenLayers, HashSet<string> offLayers)
        {
            InitializeComponent();
            FrozenLayers = frozenLayers;
            OffLayers = offLayers;
            foreach (string layer in layerNames)
            {
                cBoxLayer.Items.Add(layer);
            }
        }

        /// <summary>
        /// The four group boxes get the custom paint handler, and the default color matches the "By
        /// Layer" label (index 256).
        /// </summary>
        private void Form1_Load(object sender, EventArgs e)
        {
            // For BlueGroupBox
            groupBoxColor.Paint += blueGroupBox_Paint;
            groupBoxLayer.Paint += blueGroupBox_Paint;
            blockNameGroupBox.Paint += blueGroupBox_Paint;
            previewGroupBox.Paint += blueGroupBox_Paint;

            groupBoxColor.Enabled = false;
            groupBoxLayer.Enabled = false;
            // No layer is preselected, so Apply demands a choice unless "Use previous layer" is
            // checked.
            cBoxLayer.SelectedIndex = -1;
            buttApply.Enabled = false;

            lbl.ForeColor = Color.Black;
            lbl.Font = new Font("Arial", 7, FontStyle.Regular);
            lbl.Location = new Point(2, 2);
            colorPanel.Controls.Add(lbl);
            lbl.Visible = true;
            colorPanel.BackColor = Color.Transparent;
            lbl.Text = "By Layer";
            EntityColorIndex = 256;
        }

        /// <summary>
        /// Only the flag and the picker's enabled state change; EntityColorIndex keeps its last
        /// value when the box is checked.
        /// </summary>
        private void checkBoxColor_CheckedChanged(object sender, EventArgs e)
        {
            if (((CheckBox)sender).Checked)
            {
                colorpickerButton.Enabled = false;
                colorPanel.Enabled = false;
                label1.Enabled = false;
                UseXdataColor = true;
            }
            else
            {
                colorpickerButton.Enabled = true;
                colorPanel.Enabled = true;
                label1.Enabled = true;
                UseXdataColor = false;
            }
        }

        /// <summary>
        /// Maps the dialog's ColorMethod to an index: ByLayer gives 256, ByBlock gives 0, and any
        /// other method takes ColorIndex and paints the swatch with its RGB value.
        /// </summary>
        private void colorpickerButton_Click(object sender, EventArgs e) // Action for color button
        {
            var colorDialog = new Autodesk.AutoCAD.Windows.ColorDialog();
            colorDialog.ShowDialog();
            
            if (colorDialog.Color != null)
            {
                // Entity's Color
                if (colorDialog.Color.ColorMethod == ColorMethod.ByLayer)
                {
                    lbl.Visible = true;
                    colorPanel.BackColor = Color.Transparent;
                    lbl.Text = "By Layer";
                    EntityColorIndex = 256;
                }
                else if (colorDialog.Color.ColorMethod == ColorMethod.ByBlock)
                {
                    lbl.Visible = true;
                    colorPanel.BackColor = Color.Transparent;
                    lbl.Text = "By Block";
                    EntityColorIndex = 0;
                }
                else
                {
                    // The text label is hidden so the RGB fill of the panel is visible instead.
                    lbl.Visible = false;
                    EntityColorIndex = colorDialog.Color.ColorIndex;
                    var r = colorDialog.Color.ColorValue.R;
                    var g = colorDialog.Color.ColorValue.G;
                    var b = colorDialog.Color.ColorValue.B;
                    colorPanel.BackColor = Color.FromArgb(r, g, b);
                }
            }
        }

        /// <summary>
        /// Same pattern as the color checkbox; EntityLayer is left untouched.
        /// </summary>
        private void checkBoxLayer_CheckedChanged(object sender, EventArgs e)
        {
            if (((CheckBox)sender).Checked)
            {
                cBoxLayer.Enabled = false;
                label6.Enabled = false;
                UseXdataLayer = true;
            }
            else
            {
                cBoxLayer.Enabled = true;
                label6.Enabled = true;
                UseXdataLayer = false;

            }
        }

        private void blueGroupBox_Paint(object sender, PaintEventArgs e)
        {
            GroupBox box = sender as GroupBox;
            DrawGroupBox(box, e.Graphics, Color.FromArgb(21, 87, 138), Color.SteelBlue);
        }
        /// <summary>
        /// Redraws a group box with a custom title color and a border whose top edge runs through
        /// the middle of the title. For text 16 pixels high, the top edge sits 8 pixels down and
        /// the height shrinks by 8 plus 1.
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

                // Clearing to the form's BackColor erases the default frame before the custom one
                // is drawn.
                g.Clear(this.BackColor);
                g.DrawString(box.Text, box.Font, textBrush, box.Padding.Left, 0);

                g.DrawLine(borderPen, rect.Location, new Point(rect.X, rect.Y + rect.Height));
                g.DrawLine(borderPen, new Point(rect.X + rect.Width, rect.Y), new Point(rect.X + rect.Width, rect.Y + rect.Height));
                g.DrawLine(borderPen, new Point(rect.X, rect.Y + rect.Height), new Point(rect.X + rect.Width, rect.Y + rect.Height));
                // The top edge is split in two, leaving a gap for the title; with Padding.Left 3
                // and a title 40 wide, the gap spans x 3 to 43.
                g.DrawLine(borderPen, new Point(rect.X, rect.Y), new Point(rect.X + box.Padding.Left, rect.Y));
                g.DrawLine(borderPen, new Point(rect.X + box.Padding.Left + (int)strSize.Width, rect.Y), new Point(rect.X + rect.Width, rect.Y));
            }
        }

        /// <summary>
        /// Hiding the form lets the user pick in the drawing; the tree is replaced only if the pick
        /// returned nodes.
        /// </summary>
        private void buttSelect_Click(object sender, EventArgs e)
        {
            this.Hide();
            var selectedNode = BlockUtils.SelectBlockAndGetParents();
            if (selectedNode.Count > 0)
            {
                treeView1 = FormUtils.FillTreeView(selectedNode, treeView1);
            }
            this.Show();

            // Only top-level nodes without children are auto-checked; nested nodes keep their
            // state.
            foreach (TreeNode item in treeView1.Nodes)
            {
                if (item.Nodes.Count == 0) // if there are not child nodes
                {
                    item.Checked = true;
                }
            }
        }
        /// <summary>
        /// The preview and the enabled controls follow the clicked node's text, whether or not that
        /// node is checked.
        /// </summary>
        private void treeView1_AfterSelect(object sender, TreeViewEventArgs e)
        {
            string selectedBlockName = e.Node.Text;
            picBoxBlockImage.BackgroundImage = BlockUtils.GetBlockDefImage(selectedBlockName, null);
            groupBoxColor.Enabled = true;
            groupBoxLayer.Enabled = true;
            buttApply.Enabled = true;
        }

        private void cBoxLayer_SelectedIndexChanged(object sender, EventArgs e)
        {
            EntityLayer = cBoxLayer.SelectedItem.ToString();
        }

        private void buttApply_Click(object sender, EventArgs e)
        {
            if (treeView1.SelectedNode == null)
            {
                MessageBox.Show("Please select block");
                return;
            }
            // A combo choice still sets EntityLayer even when "Use previous layer" is checked;
            // UseXdataLayer stays true in that case.
            if (cBoxLayer.SelectedIndex != -1)  // if a layer is selected in the combobox
            {
                EntityLayer = cBoxLayer.SelectedItem.ToString();
            }
            else if (cBoxLayer.SelectedIndex == -1 && !checkBoxLayer.Checked)
            {
                MessageBox.Show("Please select layer");
                return;
            }

            var docMdi = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            // Names come from the checked boxes, not from the selected node, and a parent is
            // listed before its children.
            BlockNames = GetCheckedNodeTexts(treeView1.Nodes);
            new ChangeBlkProperties(docMdi, this);
        }
        /// <summary>
        /// Depth-first recursion over the whole subtree; an empty collection returns an empty list.
        /// </summary>
        private List<string> GetCheckedNodeTexts(TreeNodeCollection nodes)
        {
            List<string> text = new List<string>();
            foreach (TreeNode childNode in nodes)
            {
                if (childNode.Checked)
                {
                    text.Add(childNode.Text);
                }
                if (childNode.Nodes.Count > 0)
                {
                    text.AddRange(GetCheckedNodeTexts(childNode.Nodes));
                }
            }
            return text;
        }

        /// <summary>
        /// KeyPreview is on, so Escape reaches the form even when a child control has focus.
        /// </summary>
        private void ColorAndLayerForm_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                this.Close();
                OK = false;
            }
        }
    }
}
