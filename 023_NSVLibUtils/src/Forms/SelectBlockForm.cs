using System.Drawing;
using System.Windows.Forms;
using Application = Autodesk.AutoCAD.ApplicationServices.Core.Application;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

namespace NSVLibUtils.Forms;

/// <summary>
/// Lets the user choose, among the nested blocks that hold a picked entity, the one meant. The list
/// runs from the outermost block inwards.
/// </summary>
public class SelectBlockForm : Form
{
    private readonly Label labelPrompt = new() { Name = "labelPrompt", Dock = DockStyle.Top, Height = 24 };
    private readonly ListBox listBoxBlocks = new() { Name = "listBoxBlocks", Dock = DockStyle.Fill };
    private readonly Button buttonConfirm = new() { Name = "buttonConfirm", Dock = DockStyle.Bottom, Height = 30 };
    /// <summary>The block references holding the pick, innermost first, with the transform of each to the drawing.</summary>
    private readonly List<(ObjectId Id, string Name, Matrix3d Outside)> chain = [];

    /// <param name="nested">The pick; its containers are the blocks offered.</param>
    /// <param name="prompt">The text above the list.</param>
    /// <param name="buttonText">The text of the button that confirms the choice.</param>
    /// <param name="title">The window's title.</param>
    public SelectBlockForm(PromptNestedEntityResult nested, string prompt, string buttonText, string title)
    {
        Text = title;
        labelPrompt.Text = prompt;
        buttonConfirm.Text = buttonText;
        ClientSize = new Size(300, 260);
        StartPosition = FormStartPosition.CenterScreen;
        Controls.AddRange([listBoxBlocks, labelPrompt, buttonConfirm]);
        buttonConfirm.Click += ButtonConfirm_Click;

        var containers = nested.GetContainers();
        var outside = Matrix3d.Identity;
        using (var tr = Application.DocumentManager.MdiActiveDocument.Database.TransactionManager.StartOpenCloseTransaction())
        {
            for (int i = containers.Length - 1; i >= 0; i--)
            {
                var blockRef = (BlockReference)tr.GetObject(containers[i], OpenMode.ForRead);
                chain.Insert(0, (containers[i], blockRef.Name, outside));
                outside *= blockRef.BlockTransform;
            }
        }
        ObjectIds = chain.Select(c => c.Id).ToList();
        for (int i = chain.Count - 1; i >= 0; i--) listBoxBlocks.Items.Add(chain[i].Name);
        if (listBoxBlocks.Items.Count > 0) listBoxBlocks.SelectedIndex = 0;
    }

    /// <summary>True once the user has confirmed a block.</summary>
    public bool OK { get; private set; }
    /// <summary>The block references holding the pick, innermost first.</summary>
    public List<ObjectId> ObjectIds { get; }
    public string SelectedBlockName { get; private set; }
    /// <summary>From the coordinates the chosen reference is placed in to the drawing's: the placement of the blocks outside it.</summary>
    public Matrix3d Transform { get; private set; } = Matrix3d.Identity;

    private void ButtonConfirm_Click(object sender, EventArgs e)
    {
        if (listBoxBlocks.SelectedIndex < 0) return;
        var chosen = chain[chain.Count - 1 - listBoxBlocks.SelectedIndex];
        SelectedBlockName = chosen.Name;
        Transform = chosen.Outside;
        OK = true;
        Close();
    }
}
