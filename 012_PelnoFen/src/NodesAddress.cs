/*
 * Only the bundled node drawing path is set; the other three Address paths stay empty.
 */
namespace PelnoFen
{
    public class NodesAddress : Address
    {
        public override string BravotraDwgAddress { get; } = cadPath + @"\dwgFiles\NodeBlocks.dwg";
    }
}
