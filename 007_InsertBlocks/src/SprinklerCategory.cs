/*
 * Fills a category combo box with the four sprinkler category names, serving as a strategy for
 * SelectCategory.
 */
using System.Windows.Forms;

namespace InsertBlocks
{
    public class SprinklerCategory : ICategoryStrategy
    {
        public void PopulateCategory(ComboBox comboBox)
        {
            comboBox.Items.Add("Standard Spray");
            comboBox.Items.Add("Extended Coverage");
            comboBox.Items.Add("Residential");
            comboBox.Items.Add("Dry");
        }
    }
}
