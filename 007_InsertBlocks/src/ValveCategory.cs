/*
 * Supplies the three valve and equipment category names to a SelectCategory combo box.
 */
using System.Windows.Forms;

namespace InsertBlocks
{
    public class ValveCategory : ICategoryStrategy
    {
        public void PopulateCategory(ComboBox comboBox)
        {
            comboBox.Items.Add("Valves & Equipments");
            comboBox.Items.Add("Water Based");
            comboBox.Items.Add("Portable Fire Extinguishers");
        }
    }
}
