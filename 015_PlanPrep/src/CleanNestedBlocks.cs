/*
 * When the form opens, it builds a sorted map from block name to the references of that block
 * found inside other block definitions, and lists the names for ticking. Selecting a name shows a
 * preview of its definition. Hiding creates the frozen layer and the named dictionary when they
 * are missing. For each ticked reference it records the block name and former layer under the
 * reference's handle, then moves the reference onto that layer, all in one transaction, before
 * regenerating and closing.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using NSVLibUtils;

namespace PlanPrep
{
    /// <summary>
    /// Lists the blocks that are nested in other blocks placed in the drawing and hides the ticked ones:
    /// each nested reference goes to the frozen layer "NSVCleanBlocks", and the named objects dictionary
    /// "NSVCleanBlocks" keeps, under the reference's handle, an Xrecord of its block name and its layer
    /// (index 1), from which NRNB shows it again.
    /// </summary>
    public partial class CleanNestedBlocks : Form
    {
        private const string AppName = "NSVCleanBlocks";
        private readonly SortedDictionary<string, ObjectIdCollection> _nestedBlocks;

        public CleanNestedBlocks()
        {
            InitializeComponent();
            _nestedBlocks = FindNestedBlocks(Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument);
            foreach (string name in _nestedBlocks.Keys)
            {
                checkedListBox1.Items.Add(name);
            }
        }

        /// <summary>
        /// The references that lie inside block definitions, by block name; a reference counts only when
        /// the block holding it is itself placed in a layout.
        /// </summary>
        private static SortedDictionary<string, ObjectIdCollection> FindNestedBlocks(Document doc)
        {
            var nested = new SortedDictionary<string, ObjectIdCollection>();
            using (Transaction tr = doc.TransactionManager.StartTransaction())
            {
                BlockTable bt = (BlockTable)tr.GetObject(doc.Database.BlockTableId, OpenMode.ForRead);
                foreach (ObjectId btrId in bt)
                {
                    BlockTableRecord btr = (BlockTableRecord)tr.GetObject(btrId, OpenMode.ForRead);
                    // Model and paper space records are skipped, so only references inside block
                    // definitions are gathered.
                    if (btr.IsLayout)
                    {
                        continue;
                    }
                    foreach (ObjectId id in btr)
                    {
                        if (!(tr.GetObject(id, OpenMode.ForRead) is BlockReference br))
                        {
                            continue;
                        }
                        // Each reference gets a fresh collection; when it comes back empty, the
                        // reference is left out of the list.
                        ObjectIdCollection placed = new ObjectIdCollection();
                        Functions.GetNestedReferences(id, btr, ref placed);
                        if (placed.Count == 0)
                        {
                            continue;
                        }
                        // References with the same TrueName share one list entry and are hidden
                        // together.
                        string name = br.TrueName();
                        if (!nested.ContainsKey(name))
                        {
                            nested[name] = new ObjectIdCollection();
                        }
                        nested[name].Add(id);
                    }
                }
                tr.Commit();
            }
            return nested;
        }

        private void buttHide_Click(object sender, EventArgs e)
        {
            // With nothing ticked, nothing is changed and the form stays open.
            if (checkedListBox1.CheckedItems.Count == 0)
            {
                MessageBox.Show("At least one block must be selected!", "Clean Nested Blocks", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return;
            }
            Document doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
            using (doc.LockDocument())
            using (Transaction tr = doc.TransactionManager.StartTransaction())
            {
                DBDictionary nod = (DBDictionary)tr.GetObject(doc.Database.NamedObjectsDictionaryId, OpenMode.ForRead);
                DBDictionary records;
                // An existing dictionary is reused, so records from earlier runs stay alongside
                // the new ones.
                if (nod.Contains(AppName))
                {
                    records = (DBDictionary)tr.GetObject(nod.GetAt(AppName), OpenMode.ForWrite);
                }
                else
                {
                    nod.UpgradeOpen();
                    records = new DBDictionary();
                    nod.SetAt(AppName, records);
                    tr.AddNewlyCreatedDBObject(records, true);
                }
                LayerTable layers = (LayerTable)tr.GetObject(doc.Database.LayerTableId, OpenMode.ForRead);
                // The layer is created on first use and frozen on every run, so a layer thawed
                // since then is frozen again before references move onto it.
                if (!layers.Has(AppName))
                {
                    layers.UpgradeOpen();
                    LayerTableRecord layer = new LayerTableRecord { Name = AppName };
                    layers.Add(layer);
                    tr.AddNewlyCreatedDBObject(layer, true);
                }
                ((LayerTableRecord)tr.GetObject(layers[AppName], OpenMode.ForWrite)).IsFrozen = true;

                foreach (object item in checkedListBox1.CheckedItems)
                {
                    foreach (ObjectId id in _nestedBlocks[item.ToString()])
                    {
                        BlockReference br = (BlockReference)tr.GetObject(id, OpenMode.ForWrite);
                        // A reference already on the hiding layer is skipped. Otherwise a second
                        // run would replace its saved record with one naming the hiding layer as
                        // its former layer.
                        if (br.Layer == AppName)
                        {
                            continue;
                        }
                        Xrecord record = new Xrecord();
                        // Index 0 holds the block name as listed and index 1 the reference's
                        // layer, captured before the layer is changed below.
                        record.Data = new ResultBuffer(new TypedValue((int)DxfCode.Text, item.ToString()), new TypedValue((int)DxfCode.LayerName, br.Layer));
                        // The record is keyed by handle, which unlike an ObjectId stays the same
                        // across sessions, so it still points to its reference after the drawing
                        // is reopened.
                        records.SetAt(br.Handle.ToString(), record);
                        tr.AddNewlyCreatedDBObject(record, true);
                        br.Layer = AppName;
                    }
                }
                tr.Commit();
            }
            // The regeneration after the commit lets the moved references vanish from the view.
            doc.Editor.Regen();
            Close();
        }

        private void checkedListBox1_SelectedIndexChanged(object sender, EventArgs e)
        {
            // The preview follows selection rather than ticking, so a name can be previewed
            // without being ticked.
            picBoxBlockImage.BackgroundImage = BlockUtils.GetBlockDefImage(checkedListBox1.SelectedItem as string, null);
        }

        private void CleanNestedBlocks_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape) Close();
        }
    }
}
