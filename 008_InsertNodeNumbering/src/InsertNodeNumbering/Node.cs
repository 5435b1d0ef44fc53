/*
 * Holds one block reference together with its top and bottom node numbers.
 */
using Autodesk.AutoCAD.DatabaseServices;
namespace InsertNodeNumbering
{
    public class Node
    {
        public BlockReference BlockRef { get; set; }
        public string TopNodeId { get; set; }
        public string BottomNodeId { get; set; }
    }
}
