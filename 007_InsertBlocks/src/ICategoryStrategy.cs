using System.Windows.Forms;

namespace InsertBlocks
{
    /// <summary>
    /// Fills the category list of the SelectCategory form: one strategy for sprinklers, one for valves.
    /// </summary>
    public interface ICategoryStrategy
    {
        void PopulateCategory(ComboBox comboBox);
    }
}
