using PelnoFen;

namespace InsertBlocks
{
    /// <summary>
    /// Picks a valve or device of the valves library.
    /// </summary>
    public class ValveForm : BlockLibraryForm
    {
        public ValveForm() : base(new ValveCategory(), new ValvesAddress())
        {
            Text = "Valves & Devices";
        }
    }
}
