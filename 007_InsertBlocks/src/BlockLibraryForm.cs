using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;
using NSVLibUtils;
using PelnoFen;
using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;

namespace InsertBlocks
{
    /// <summary>
    /// Lists the blocks of one category of a block library, each by its icon, and hands on the block the
    /// user picks as a new reference to place. The icons are the library's: one file per block, named after
    /// it, in the category's folder of the bundled icons and of the user's.
    /// </summary>
    public partial class BlockLibraryForm : Form
    {
        /// <summary>
        /// Stays null when the form is closed without a choice, so callers must check it for null.
        /// </summary>
        public BlockReference BlockToJig;
        private readonly ICategoryStrategy _categoryStrategy;
        private readonly Address _address;

        protected BlockLibraryForm(ICategoryStrategy categoryStrategy, Address address)
        {
            InitializeComponent();
            KeyPreview = true;
            _categoryStrategy = categoryStrategy;
            _address = address;
        }

        /// <summary>
        /// Lists the blocks of the category the user picks; the list stays as it was when none is picked.
        /// </summary>
        private void btnCategory_Click(object sender, EventArgs e)
        {
            SelectCategory selectCategory = new SelectCategory(_categoryStrategy);
            selectCategory.ShowDialog();
            if (selectCategory.SelectedItem == null)
            {
                return;
            }
            btnCategory.Text = selectCategory.SelectedItem;
            listBlocks.Items.Clear();
            imageList1.Images.Clear();
            foreach (string folder in new[] { _address.BRAVOTRABmpAddress, _address.UserBmpAddress }.Select(f => f + selectCategory.SelectedItem).Where(Directory.Exists))
            {
                foreach (string file in Directory.GetFiles(folder, "*.bmp"))
                {
                    string blockName = Path.GetFileNameWithoutExtension(file);
                    imageList1.Images.Add(blockName, Image.FromStream(new MemoryStream(File.ReadAllBytes(file))));
                    listBlocks.Items.Add(blockName, blockName);
                }
            }
        }

        private void btnInsert_Click(object sender, EventArgs e)
        {
            if (listBlocks.SelectedItems.Count == 0)
            {
                MessageBox.Show("Please select one option", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            // The definition is copied into the drawing from the library that has it.
            string blockName = listBlocks.SelectedItems[0].Text;
            if (BlockDefs.GetNSVBlock(blockName) is not ObjectId blockId)
            {
                MessageBox.Show(blockName + " is not in the block library", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            OnBlockChosen();
            BlockToJig = new BlockReference(Point3d.Origin, blockId);
            Close();
        }

        /// <summary>
        /// Called when the user has picked a block, before the form closes.
        /// </summary>
        protected virtual void OnBlockChosen()
        {
        }

        private void BlockLibraryForm_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                Close();
            }
        }
    }
}
