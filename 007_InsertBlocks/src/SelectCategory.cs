/*
 * A modal dialog that lets the user pick one entry from a combo box whose items come from the
 * strategy passed to the constructor. The strategy fills the list when the form loads. Done stores
 * the choice as text in SelectedItem and closes, while Escape closes the form with SelectedItem
 * still null.
 */
using System;
using System.Windows.Forms;

namespace InsertBlocks
{
    public partial class SelectCategory : Form
    {
        public string SelectedItem;
        private ICategoryStrategy _categoryStrategy;
        public SelectCategory(ICategoryStrategy categoryStrategy)
        {
            InitializeComponent();
            // KeyPreview lets the form receive Escape even while the combo box has focus.
            KeyPreview = true;
            _categoryStrategy = categoryStrategy;
        }

        private void selectCategory_Load(object sender, EventArgs e)
        {
            _categoryStrategy.PopulateCategory(comboBox1);
        }

        private void button1_Click(object sender, EventArgs e)
        {
            // If nothing is selected, the dialog stays open after the warning.
            if (comboBox1.SelectedItem == null)
            {
                MessageBox.Show("Please select one option", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            SelectedItem = comboBox1.SelectedItem.ToString();
            Close();
        }

        private void selectCategory_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                Close();
            }
        }
    }
}
