/*
 * Holds two block ObjectIds, OrdinaryBlock and IntermidiateBlock, set once in the constructor and
 * exposed read-only.
 */
using Autodesk.AutoCAD.DatabaseServices;

namespace Design_Assistant
{
    class SprinklerBlock
    {
        public ObjectId OrdinaryBlock { get; }
        public ObjectId IntermidiateBlock { get; }

        public SprinklerBlock(
            ObjectId ordinaryBlock,
            ObjectId intermidiateBlock
          )
        {
            OrdinaryBlock = ordinaryBlock;
            IntermidiateBlock = intermidiateBlock;
        }
    }
}
