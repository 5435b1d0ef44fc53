using Autodesk.AutoCAD.DatabaseServices;
using NSVLibUtils;
using QuikGraph;
using System.Collections.Generic;

namespace PipeScheduling
{
    /// <summary>
    /// An undirected pipe edge tied to one drawing line. PipeSize is filled in by
    /// InitializePipeSize.
    /// </summary>
    internal class PipeData : IUndirectedEdge<Node>
    {
        public PipeData(Node source, Node target)
        {
            Source = source;
            Target = target;
        }

        public Autodesk.AutoCAD.DatabaseServices.ObjectId LineObjID { get; set; }
        public double Length { get; set; }
        public Node Source { get; }
        public Node Target { get; }
        public double PipeSize { get; set; }

        /// <summary>
        /// Determines the pipe size from the number of sprinklers this pipe feeds
        /// </summary>
        public void InitializePipeSize(UndirectedGraph<Node, PipeData> graph)
        {
            // Needs the graph to be leveled and its sprinkler counts accumulated first. Otherwise
            // this uses the default counts.
            PipeSize = PipeSchedualingTable.GetSize(FindNumberOfFeedingSprinklers(graph));
        }

        /// <summary>
        /// Sets pipe dia on pipe objects xdata in drawing
        /// </summary>
        /// <param name="tr">The Database transaction that is used or being processed</param>
        public void SetPipeXdata(Transaction tr)
        {
            // Stored as the "dia" entry under the "NSVPipe" application name. The value is inches
            // or millimetres depending on InputData.Unit.
            Dictionary<string, string> list = new() { { "dia", PipeSize.ToString(System.Globalization.CultureInfo.InvariantCulture) } };
            var pipeLine = tr.GetObject(LineObjID, OpenMode.ForWrite) as Line;
            XDataUtil.SetXdata(tr, pipeLine, "NSVPipe", list);
        }

        private int FindNumberOfFeedingSprinklers(UndirectedGraph<Node, PipeData> graph)
        {
            Node realSource = GraphUtils.GetRealNode(graph, Source);
            Node realTarget = GraphUtils.GetRealNode(graph, Target);

            // The node with the greater level is the downstream end, and its count is the number
            // of sprinklers this pipe feeds. Example: a leaf at level 3 with 1 sprinkler on a pipe
            // to level 2 gives 1.
            if (realSource.Level > realTarget.Level)
            {
                return realSource.NumberOfFeededSprinkler;
            }

            return realTarget.NumberOfFeededSprinkler;
        }
    }
}
