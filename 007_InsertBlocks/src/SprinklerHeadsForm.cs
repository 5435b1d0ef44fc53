using PelnoFen;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace InsertBlocks
{
    /// <summary>
    /// Picks a sprinkler head of the heads library and the specification its attributes get.
    /// </summary>
    public class SprinklerHeadsForm : BlockLibraryForm
    {
        /// <summary>
        /// The head's attribute values by tag, as typed on the form.
        /// </summary>
        public Dictionary<string, string> Spec = SprinklerData.GetSprinklerSpec();

        public SprinklerHeadsForm() : this("Insert")
        {
        }

        /// <param name="mode">The text of the button that confirms the head, e.g. "Replace".</param>
        public SprinklerHeadsForm(string mode) : base(new SprinklerCategory(), new HeadsAddress())
        {
            Text = "Sprinkler Heads";
            btnInsert.Text = mode;
            // One box per attribute, named after its tag without spaces ("K Factor" gives txtKFactor).
            foreach (string tag in Spec.Keys)
            {
                tableSpec.Controls.Add(new Label { Text = tag + ":", AutoSize = true });
                tableSpec.Controls.Add(new TextBox { Name = "txt" + tag.Replace(" ", ""), Width = 200 });
            }
        }

        protected override void OnBlockChosen()
        {
            foreach (string tag in Spec.Keys.ToList())
            {
                Spec[tag] = tableSpec.Controls["txt" + tag.Replace(" ", "")].Text;
            }
        }
    }
}
