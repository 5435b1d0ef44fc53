using System.Linq;
using Autodesk.AutoCAD.DatabaseServices;
using GeneralEngineering;
using GeneralEngineering.TableShit;

namespace SprinklerVELRIVIO
{
    /// <summary>
    /// The list of sprinklers in a form: the table form of the lists of material (NLOM), filled with the
    /// sprinkler rows of the given block references.
    /// </summary>
    public class FormTable : GeneralEngineering.FormTable
    {
        public FormTable(ObjectIdCollection nsvBlkobjectIds) : base(SprinklerTable(nsvBlkobjectIds))
        {
        }

        private static NSVTable SprinklerTable(ObjectIdCollection nsvBlkobjectIds)
        {
            using (Transaction tr = nsvBlkobjectIds[0].Database.TransactionManager.StartOpenCloseTransaction())
            {
                var blocks = nsvBlkobjectIds.Cast<ObjectId>().Select(id => (BlockReference)tr.GetObject(id, OpenMode.ForRead)).ToList();
                return TableGenerator.GetSprinklerTable(GeneralEngineering.CountBlocks.GetBlocksTable(blocks), "List of Sprinklers");
            }
        }
    }
}
