/*
 * Lets the user edit a table of ceiling heights keyed by hatch pattern. The constructor copies the
 * given heights into HatchElevationDictionary and fills the pattern box with the distinct pattern
 * names of the hatches in the current space. It then lists the entries and shows itself modally,
 * so it returns only once the dialog closes. Set and Remove change the copy and relist it. Done
 * clears Cancel, while Escape or the close box leave it true. The caller's dictionary is only read
 * here, so the caller takes the result from HatchElevationDictionary afterwards.
 */
using System;
using System.Collections;
using System.Collections.Specialized;
using System.Linq;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;

namespace PlanPrep
{
    /// <summary>
    /// Edits the ceiling heights by hatch pattern, starting from the saved ones; the patterns of the
    /// drawing's hatches are offered. Cancel is set unless the dialog is closed with Done.
    /// </summary>
    public partial class FillHatchElevationDictionary : Form
    {
        public bool Cancel = true;
        public StringDictionary HatchElevationDictionary = new StringDictionary();

        public FillHatchElevationDictionary(StringDictionary hatchElevations)
        {
            InitializeComponent();
            foreach (DictionaryEntry entry in hatchElevations)
            {
                // StringDictionary stores keys in lower case, so a pattern saved as ANSI31 is
                // listed and matched as ansi31.
                HatchElevationDictionary[(string)entry.Key] = (string)entry.Value;
            }
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            using (Transaction tr = doc.TransactionManager.StartTransaction())
            {
                BlockTableRecord space = (BlockTableRecord)tr.GetObject(doc.Database.CurrentSpaceId, OpenMode.ForRead);
                foreach (string pattern in space.Cast<ObjectId>().Select(id => tr.GetObject(id, OpenMode.ForRead)).OfType<Hatch>().Select(h => h.PatternName).Distinct())
                {
                    cBoxPattern.Items.Add(pattern);
                }
                tr.Commit();
            }
            FillList();
            ShowDialog();
        }

        private void FillList()
        {
            listCodes.Items.Clear();
            foreach (string key in HatchElevationDictionary.Keys.Cast<string>().OrderBy(k => k))
            {
                listCodes.Items.Add(key + " = " + HatchElevationDictionary[key]);
            }
        }

        private void buttAdd_Click(object sender, EventArgs e)
        {
            // Only emptiness is checked; the height is kept as the typed text and is not parsed as
            // a number.
            if (cBoxPattern.Text.Trim() == "" || textElevation.Text.Trim() == "")
            {
                MessageBox.Show("Enter a hatch pattern and its ceiling height", "Ceiling Heights", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            HatchElevationDictionary[cBoxPattern.Text.Trim()] = textElevation.Text.Trim();
            FillList();
        }

        private void buttRemove_Click(object sender, EventArgs e)
        {
            // The key comes from the pattern box, not from the list selection; a pattern with no
            // entry leaves the table unchanged.
            HatchElevationDictionary.Remove(cBoxPattern.Text.Trim());
            FillList();
        }

        private void buttDone_Click(object sender, EventArgs e)
        {
            Cancel = false;
            Close();
        }

        private void FillHatchElevationDictionary_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape) Close();
        }
    }
}
