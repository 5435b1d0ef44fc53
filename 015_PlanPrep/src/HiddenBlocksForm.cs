/*
 * Dialog that lists the block names passed in, previews the highlighted one and acts on the
 * checked ones. Show Block restores each through ShowBlock.ByFrozenLayer and Remove Block passes
 * each to BlockUtils.DeleteNestedBlock, with a regen after each so the drawing redraws.
 */
using Autodesk.AutoCAD.ApplicationServices;
using NSVLibUtils;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

namespace PlanPrep
{
    public partial class HiddenBlocksForm : System.Windows.Forms.Form
    {
        public HiddenBlocksForm(List<string> hiddenBlockNames)
        {
            InitializeComponent();
            FillCheckListBox(hiddenBlockNames);
        }

        /// <summary>
        /// Names already present are skipped, so repeated names in the input appear once.
        /// </summary>
        private void FillCheckListBox(List<string> hiddenBlockNames)
        {
            foreach (var block in hiddenBlockNames)
            {
                if (!checkedListBox1.Items.Contains(block))
                {
                    checkedListBox1.Items.Add(block);
                }
            }
        }
        private void buttShow_Click(object sender, EventArgs e)
        {
            // With nothing checked the drawing is left unchanged and only a message is shown.
            if (checkedListBox1.CheckedItems.Count > 0)
            {
                foreach (object item in checkedListBox1.CheckedItems)
                {
                    string blockName = item.ToString();
                    Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
                    // ByFrozenLayer locks the document itself and moves each recorded reference of
                    // this block back to its saved layer.
                    ShowBlock.ByFrozenLayer(doc, blockName);
                    doc.Editor.Regen();
                }
            }
            else
            {
                MessageBox.Show("Please select block", "Delete Blocks", MessageBoxButtons.OK);
            }
        }

        private void buttRemove_Click(object sender, EventArgs e)
        {
            // As with Show Block, nothing happens to the drawing unless at least one item is
            // checked.
            if (checkedListBox1.CheckedItems.Count > 0)
            {
                foreach (object item in checkedListBox1.CheckedItems)
                {
                    string blockName = item.ToString();
                    Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
                    BlockUtils.DeleteNestedBlock(blockName);
                    doc.Editor.Regen();
                }
            }
            else
            {
                MessageBox.Show("At least one block must be selected!", "Retrieve Hidden Blocks", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void checkedListBox1_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The preview follows the highlighted item, which need not be checked; the returned
            // image is stretched to fill the picture box.
            string blockName = checkedListBox1.SelectedItem as string;
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            Image img = BlockUtils.GetBlockDefImage(blockName, null);
            picBoxBlockImage.BackgroundImage = img;
        }

        /// <summary>
        /// The designer sets KeyPreview, so Escape reaches this handler even while a child control
        /// has focus.
        /// </summary>
        private void HiddenBlocksForm_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                this.Close();
            }
        }
    }
}
