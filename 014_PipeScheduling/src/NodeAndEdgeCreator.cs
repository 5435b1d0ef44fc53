/*
 * Reads the selected drawing lines and turns each into a pipe edge between two end nodes,
 * recording the line's length and object id on the edge. End nodes are deduplicated into
 * TotalNodes by Node's tolerance-based equality, but each edge keeps the fresh Node objects made
 * for its own line. Graph code therefore maps edge ends back to the stored vertices through
 * GraphUtils.
 */
using Autodesk.AutoCAD.DatabaseServices;
using System;
using System.Collections.Generic;

namespace PipeScheduling
{
    using Autodesk.AutoCAD.ApplicationServices;
    using Autodesk.AutoCAD.DatabaseServices;
    using Autodesk.AutoCAD.Geometry;

    class NodeAndEdgeCreator
    {
        ObjectIdCollection _pipeLineIds;
        Document _doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
        Database _db = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Database;

        public List<(Node, PipeData, Node)> Data = new();
        public List<Node> TotalNodes = new();
        public List<PipeData> TotalEdge = new();

        public NodeAndEdgeCreator(ObjectIdCollection ids)
        {
            _pipeLineIds = ids;

            // With no ids, Data, TotalNodes and TotalEdge stay empty and no transaction is opened.
            if (ids.Count == 0)
            {
                return;
            }

            Data = GetData();
        }

        /// <summary>
        /// Gets a list of nodes and it's edges from ObjectIds
        /// </summary>
        private List<(Node, PipeData, Node)> GetData()
        {
            List<(Node, PipeData, Node)> result = new();

            using (OpenCloseTransaction tr = _db.TransactionManager.StartOpenCloseTransaction())
            {
                NodeDegreeFinder degreeFinder = new(_pipeLineIds);

                foreach (ObjectId item in _pipeLineIds)
                {
                    try
                    {
                        Line line = tr.GetObject(item, OpenMode.ForRead) as Line;

                        // The degree counts the selected lines touching this end, e.g. 3 at a tee.
                        int degree = degreeFinder.FindDegree(line.StartPoint);
                        Node Node1 = new(line.StartPoint, degree);
                        // Contains goes through Equals, so an end within tolerance of a stored
                        // node is not added again.
                        if (!TotalNodes.Contains(Node1))
                        {
                            TotalNodes.Add(Node1);
                        }

                        degree = degreeFinder.FindDegree(line.EndPoint);
                        Node Node2 = new(line.EndPoint, degree);
                        if (!TotalNodes.Contains(Node2))
                        {
                            TotalNodes.Add(Node2);
                        }

                        // Source is the line's end point and Target its start point, while the
                        // tuple lists them in start-to-end order.
                        PipeData data = new(Node2, Node1);
                        TotalEdge.Add(data);


                        data.Length = line.Length;
                        data.LineObjID = item;
                        result.Add((Node1, data, Node2));
                    }
                    catch (Exception ex)
                    {
                        throw ex;
                    }
                }
                tr.Commit();
            }
            return result;
        }
    }
}
