/*
 * Dialog that asks which of lineweight, thickness and global width to zero. It exposes the choice
 * through three public fields that are read after it closes.
 */
using System;
using System.Windows.Forms;
namespace PlanPrep
{
    public partial class ForceLineWeightForm : Form
    {
        public ForceLineWeightForm()
        {
            InitializeComponent();
            this.KeyPreview = true;
        }

        public bool lineWeight;
        public bool thickness;
        public bool globalWidth;
        private bool _flag = false;

        private void doneButton_Click(object sender, EventArgs e)
        {
            lineWeight = lwCheckBox.Checked;
            thickness = tCheckBox.Checked;
            globalWidth = gwCheckBox.Checked;

            // With nothing ticked the form stays open after the warning, so Done only closes it
            // once at least one option is set.
            if (!lineWeight && !thickness && !globalWidth)
            {
                MessageBox.Show("Choose at Least One Option", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            _flag = true; // Flag for valid checkbox selection
            this.Close();
        }
        private void selectForm_FormClosing(object sender, FormClosingEventArgs e)
        {
            // Closing by Escape or the window button leaves _flag false, so all three fields are
            // cleared and the caller sees no work to do.
            if (!_flag)
            {
                lineWeight = false;
                thickness = false;
                globalWidth = false;
            }
        }

        private void selectForm_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape) this.Close();
        }
    }
}
