/*
 * A picker of layer names. The caller shows the form and then reads selectedLayer.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace PlanPrep
{
    /// <summary>
    /// Lists the layers to choose one from; selectedLayer stays null unless a layer is chosen and Done
    /// pressed.
    /// </summary>
    public partial class LayerList : Form
    {
        public string selectedLayer;

        public LayerList(string title, HashSet<string> layerNames)
        {
            InitializeComponent();
            Text = title;
            // The set's own order is dropped, and the names are listed alphabetically.
            listBoxLayers.Items.AddRange(layerNames.OrderBy(name => name).ToArray<object>());
        }

        private void buttDone_Click(object sender, EventArgs e)
        {
            // Pressing Done with nothing selected shows a warning and keeps the form open.
            if (listBoxLayers.SelectedItem == null)
            {
                MessageBox.Show("Please select layer", "Select Layer", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            selectedLayer = listBoxLayers.SelectedItem.ToString();
            Close();
        }

        private void LayerList_KeyDown(object sender, KeyEventArgs e)
        {
            // Escape closes the form without setting selectedLayer, so it stays null.
            if (e.KeyCode == Keys.Escape) Close();
        }
    }
}
