using System.Windows.Forms;

namespace NSVLibUtils;

public static class FormUtils
{
    /// <summary>Fills the tree with the block names as a chain, each name a child of the one before it; returns the tree.</summary>
    public static TreeView FillTreeView(List<string> blockNames, TreeView treeView)
    {
        treeView.Nodes.Clear();
        var nodes = treeView.Nodes;
        foreach (var name in blockNames) nodes = nodes.Add(name, name).Nodes;
        treeView.ExpandAll();
        return treeView;
    }
}
