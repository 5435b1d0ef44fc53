/*
 * Redraws a pipe graph in the active AutoCAD drawing, turning each edge into a Line between its
 * two node points and tagging it with pipe properties as extended data. DrawGraph first erases the
 * lines that edges already refer to, along with the objects FilterSelection returns for them, in
 * its own committed transaction. It then draws every edge inside a second transaction, committed
 * once at the end.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using NSVLibUtils;
using PelnoFen.Enums;
using QuikGraph;
using System.Collections.Generic;
using NSVLibUtils.To3dPipe;
using NorbeDor;
using AcadApp = Autodesk.AutoCAD.ApplicationServices.Core.Application;

namespace PipeApp
{
    class PipeGraphDrawer
    {
        /// <summary>
        /// This class only reads the graph; both removal and drawing walk its Edges.
        /// </summary>
        private BidirectionalGraph<PipeNode, PipeEdge> graph;
        public PipeGraphDrawer(BidirectionalGraph<PipeNode, PipeEdge> graph)
        {
            this.graph = graph;
        }
        public void DrawGraph()
        {
            Document doc = AcadApp.DocumentManager.MdiActiveDocument;
            RemoveOldPipes();
            using (Transaction tr = doc.Database.TransactionManager.StartTransaction())
            {
                foreach (var edge in graph.Edges)
                    DrawEdge(tr, edge);
                tr.Commit();
            }
        }
        private void DrawEdge(Transaction tr, PipeEdge edge)
        {
            Line line = new Line(edge.Source.Point, edge.Target.Point);
            if(edge.isMain == true)
                line.Layer = NSVLayers.MULTILINE3D.ToString();
            else
                line.Layer = NSVLayers.MULTILINE3D.ToString();
            // 256 is the ByLayer colour index, so the line takes its colour from the layer set
            // above.
            line.ColorIndex = 256;
            // Values are stored under the PIPE application name: the edge's string fields, plus
            // isMain as text.
            Dictionary<string, string> regDatawithKeyAcadType = new Dictionary<string, string>();
            regDatawithKeyAcadType.Add("type", "pipe");
            regDatawithKeyAcadType.Add("size", edge.size);
            regDatawithKeyAcadType.Add("dia", edge.dia);
            regDatawithKeyAcadType.Add("cFactor", edge.cFactor);
            regDatawithKeyAcadType.Add("ismain", edge.isMain.ToString());
            regDatawithKeyAcadType.Add("material", edge.material);
            ObjectsUtils.DrawObjects(line);
            XDataUtil.SetXdata(tr, line, NSVRegAppNames.PIPE.ToString(), regDatawithKeyAcadType);
        }
        private void RemoveOldPipes()
        {
            Document adoc = AcadApp.DocumentManager.MdiActiveDocument;
            using (Transaction tr = adoc.TransactionManager.StartTransaction())
            {
                foreach (var edge in graph.Edges)
                {
                    // Edges with no recorded line id are skipped.
                    if (edge.LineObjID != ObjectId.Null)
                    {
                        var line = tr.GetObject(edge.LineObjID, OpenMode.ForWrite) as Line;
                        // Related objects are looked up from the line before it is erased, and a
                        // null result means nothing else is removed.
                        ObjectIdCollection txt = FilterSelection.GetPrettyPipe(adoc.Editor, line);
                        line.Erase();
                        if (txt != null)
                        {
                            foreach (ObjectId obj in txt)
                            {
                                var ent = tr.GetObject(obj, OpenMode.ForWrite) as Entity;
                                ent.Erase();
                            }
                        }
                    }
                }
                tr.Commit();
            }
        }
    }
}
