/*
 * Runs the interactive loop that places node blocks one after another, records the pipe run to
 * each new node, and numbers each next node automatically. For each attempt, JigNode builds the
 * block reference in a fresh transaction, then calls Editor.Drag. Drag calls Sampler to track the
 * cursor and WorldDraw to preview the reference shifted by the cursor point. When a point is
 * accepted, the reference is moved, the connection is written through
 * FindNodeConnectionandInsertToExcel, the number is advanced and the transaction commits. Keywords
 * change the rotation, scale, numbers or node type and restart the attempt without committing,
 * which discards the preview. RowIndex carries the next worksheet row across nodes and back to the
 * caller.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.GraphicsInterface;
using Autodesk.AutoCAD.Runtime;
using Document = Autodesk.AutoCAD.ApplicationServices.Document;
using System;
using System.Collections.Generic;
using System.Linq;
using Excel = Microsoft.Office.Interop.Excel;
using InsertNodeNumbering;

namespace JIGBlockRef
{
    public class DragEntitiesFromOriginJig : DrawJig
    {
        /// <summary>
        /// Set by Sampler and read by WorldDraw. It is also the NodePosition given to the next node
        /// that is built.
        /// </summary>
        public Point3d dragPoint;

        private Document _dwg;

        private BlockReference blkRef;
        private Database _db;
        private Editor _ed;
        private string _nodeType;
        private double _rotation;

        /// <summary>
        /// Maps each attribute-reference id of blkRef to its definition id. WorldDraw needs an
        /// entry for every reference in the collection.
        /// </summary>
        public Dictionary<ObjectId, ObjectId> _atts = new();
        /// <summary>
        /// True until the first node of a new project has been accepted. Only that node skips the
        /// prompt for a previous node.
        /// </summary>
        private bool _firstNode = true;
        public int RowIndex;

        #region Excel
        public static Excel.Application excelApp;
        public static Excel._Workbook wbk;
        public static Excel._Worksheet wsh;
        // store the excel workbook object.
        #endregion
        Transaction _tr;
        #region Constructors and Destructor
        /// <summary>
        /// Displacement from the origin by the drag point's vector. WorldDraw recomputes it on each
        /// redraw, and JigNode applies it to the reference on acceptance.
        /// </summary>
        public Matrix3d Transform { get; private set; }


        /// <summary>
        /// The whole placement session runs inside the constructor. Once it returns, RowIndex holds
        /// the next free worksheet row.
        /// </summary>
        public DragEntitiesFromOriginJig(Document doc, NodeProperties nodeProperties, Excel.Application application, Excel._Worksheet Worksheet, int rowIndex, bool startProject, double unitConvert)
        {
            _dwg = doc;
            _ed = _dwg.Editor;
            _db = _dwg.Database;
            excelApp = application;
            wsh = Worksheet;
            RowIndex = rowIndex;
            JigNode(nodeProperties, startProject, unitConvert);
        }

        /// <summary>
        /// For a jig that drags a reference already built (NodeJig): no session is run here.
        /// </summary>
        protected DragEntitiesFromOriginJig(Transaction tr, BlockReference blockReference, Dictionary<ObjectId, ObjectId> atts)
        {
            _tr = tr;
            blkRef = blockReference;
            _atts = atts;
        }

        private void JigNode(NodeProperties nodeProperties, bool startProject, double unitConvert)
        {
            // The scale is multiplicative: entering 2 and then 1.5 gives a scale of 3.
            double scale = 1;
            bool isDone = false;
            // Persists across iterations, so pressing Enter at the previous-node prompt reuses the
            // last node picked.
            var option = ObjectId.Null;

            var name = nodeProperties.NodeName;
            var nodeValue = nodeProperties.NodeValue;
            _nodeType = nodeProperties.NodeType;
            var numberOfAtts = nodeProperties.AttNumber;

            while (!isDone)
            {                
                nodeProperties = new NodeProperties
                {
                    NodeName = name,
                    NodeType = _nodeType,
                    NodeRotation = _rotation,
                    NodeScale = scale,
                    AttNumber = numberOfAtts,
                    NodePosition = dragPoint,
                };

                // Refills NodeValue from the local list, so the new properties carry the current
                // numbers.
                nodeProperties.NodeValue.Clear();

                foreach (var val in nodeValue)
                {
                    nodeProperties.NodeValue.Add(val);
                }

                // One transaction per attempt. Leaving the using block without Commit, through
                // continue or break, aborts it and removes the reference just built.
                using (var tr = _db.TransactionManager.StartTransaction())
                {
                    // WorldDraw reads the attributes through this transaction during Drag.
                    _tr = tr;
                    var createBlkRef = new CreateBlockRefrenceWithAttribute(nodeProperties, _dwg, tr);

                    blkRef = createBlkRef.BlkRef;

                    _atts = createBlkRef.Attributes;

                    var promptStatus = _ed.Drag(this);

                    if (promptStatus.Status == PromptStatus.OK)
                    {
                        blkRef.TransformBy(Transform);

                        // For the first node of a new project, a Double node asks for the pipe
                        // length between its own two numbers and writes one row. A Single first
                        // node writes nothing.
                        if (_firstNode && startProject)
                        {
                            if (_nodeType == "Double")
                            {
                                var nodes = GetBlockAttribute(blkRef);
                                var length = GetLineLenghtBetweenDoubleNodes(nodes);

                                var find = new FindNodeConnectionandInsertToExcel(nodes[0], nodes[1], length, RowIndex, excelApp, wsh, unitConvert);
                                RowIndex = find._rowIndex;
                            }

                            _firstNode = false;
                            startProject = false;
                        }
                        else if (!startProject)
                        {
                            var pno = new PromptEntityOptions($"\nSelect Previous Node is connected to current node");
                            pno.SetRejectMessage("Unacceptable Object");
                            pno.SetMessageAndKeywords("\nSelect Previous Node is connected to current node or [Undo]", "Undo");
                            pno.AddAllowedClass(typeof(BlockReference), true);
                            pno.AllowNone = true;

                            // Undo continues without committing, so both the erase and the
                            // insertion are rolled back. Cancel leaves the loop, and the node is
                            // also discarded.
                            var per1 = _ed.GetEntity(pno);

                            if (per1.Status == PromptStatus.Keyword)
                            {
                                var attEnt = (Entity)tr.GetObject(blkRef.ObjectId, OpenMode.ForWrite);
                                attEnt.Erase();

                                continue;
                            }
                            else if (per1.Status == PromptStatus.Cancel)
                            {
                                break;
                            }


                            // With AllowNone, Enter returns a null id, and option keeps the
                            // earlier selection.
                            if (per1.ObjectId != ObjectId.Null)
                            {
                                option = per1.ObjectId;
                            }

                            if (option != ObjectId.Null)
                            {
                                var br = tr.GetObject(option, OpenMode.ForRead) as BlockReference;

                                var find= new FindNodeConnectionandInsertToExcel(_dwg, blkRef, br, RowIndex, _nodeType, excelApp, wsh, unitConvert);
                                // A returned row index of 0 ends the session before the commit, so
                                // this node is not kept.
                                if (find._rowIndex == 0)
                                {
                                    isDone = true;
                                    break;
                                }
                              RowIndex = find._rowIndex;
                               
                            }
                        }

                        // After a Double node, placement switches to single nodes. The next number
                        // is derived from the second number of the double.
                        if (_nodeType == "Double")
                        {
                            name = "SingleNode";
                            _nodeType = "Single";
                            numberOfAtts = 1;
                            nodeValue = IncreaseAttributeNumber(nodeValue, "Double");
                        }
                        else if (_nodeType == "Single")
                        {
                            nodeValue = IncreaseAttributeNumber(nodeValue, _nodeType);
                        }


                        // This is the only place an attempt is committed. It runs only after an
                        // accepted point that did not end in Undo, Cancel or a zero row index.
                        tr.Commit();
                    }

                    else if (promptStatus.Status == PromptStatus.Keyword)
                    {

                        // Each keyword ends with continue, which drops the current preview and
                        // rebuilds the node with the new settings on the next iteration.
                        var option_key = promptStatus.StringResult;
                        switch (option_key)
                        {
                            case "Rotation":
                                {
                                    var rotdo = new PromptPointOptions("\nRotate Left or Right");
                                    rotdo.SetMessageAndKeywords("Rotate Left or Right [Left/Right]", "Left Right");
                                    var resultRot = _ed.GetPoint(rotdo);

                                    if (resultRot.StringResult == "Left")
                                    {
                                        // Rotation accumulates in quarter turns. Left twice adds π
                                        // in total.
                                        _rotation = (_rotation + (Math.PI / 2));
                                    }
                                    else if (resultRot.StringResult == "Right")
                                    {
                                        _rotation = (_rotation - (Math.PI / 2));
                                    }

                                    continue;
                                }
                            case "Scale":
                                {
                                    var scaleResult = _ed.GetDouble("Insert Scale");
                                    if (scaleResult.Status == PromptStatus.OK)
                                    {
                                        scale *= scaleResult.Value;
                                    }
                                    continue;
                                }
                            case "ReNumber":
                                {
                                    if (_nodeType == "Double")
                                    {
                                        nodeValue = GetDoubleNodeAttributes(nodeValue);
                                    }
                                    else
                                    {
                                        nodeValue = GetSingleNodeAttribute(nodeValue);
                                    }
                                    continue;
                                }
                            case "DoubleNode":
                                {
                                    name = "DoubleNode";
                                    _nodeType = "Double";
                                    numberOfAtts = 2;
                                    nodeValue = GetDoubleNodeAttributes(nodeValue);

                                    continue;
                                }
                            case "SIngleNode":
                                {
                                    name = "SingleNode";
                                    _nodeType = "Single";
                                    numberOfAtts = 1;
                                    nodeValue = GetSingleNodeAttribute(nodeValue);

                                    continue;
                                }
                        }
                    }
                    else if (promptStatus.Status is (PromptStatus.Cancel) || promptStatus.Status == PromptStatus.None)
                    {
                        isDone = true;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Reads the first entry for "Single" and the second for any other type, and always writes
        /// the result into the first entry of the same list. Digits and letters are collected
        /// separately, so "P12" gives "P13" and "A1B2" gives "AB13". Leading zeros are lost, so
        /// "P07" becomes "P8". If there are no digits, the list is returned unchanged.
        /// </summary>
        private List<string> IncreaseAttributeNumber(List<string> nodesNumbers, string nodeType)
        {
            string resultNo;
            string resultString;

            if (nodeType == "Single")
            {
                resultNo = new string(nodesNumbers[0].Where(char.IsDigit).ToArray());
                resultString = new string(nodesNumbers[0].Where(char.IsLetter).ToArray());
            }
            else
            {
                resultNo = new string(nodesNumbers[1].Where(char.IsDigit).ToArray());
                resultString = new string(nodesNumbers[1].Where(char.IsLetter).ToArray());
            }

            if (resultNo != "")
            {
                var intResult = double.Parse(resultNo);
                intResult += 1;

                nodesNumbers[0] = resultString + intResult;
            }

            return nodesNumbers;
        }

        /// <summary>
        /// Clears and refills the given list in place and returns that same list.
        /// </summary>
        private List<string> GetSingleNodeAttribute(List<string> nodesNumbers)
        {
            nodesNumbers.Clear();

            PromptStringOptions pso = new PromptStringOptions("Insert Node Number");
            nodesNumbers.Add(_ed.GetString(pso).StringResult);

            return nodesNumbers;
        }

        /// <summary>
        /// The first entry comes from the "Top" prompt and the second from the "Bottom" prompt, so
        /// index 0 is the top number.
        /// </summary>
        private List<string> GetDoubleNodeAttributes(List<string> nodesNumbers)
        {
            nodesNumbers.Clear();

            PromptStringOptions pso = new PromptStringOptions("");
            pso.Message = "Insert Top Nodes number";
            nodesNumbers.Add(_ed.GetString(pso).StringResult);

            pso.Message = "Insert Bottom Nodes number";
            nodesNumbers.Add(_ed.GetString(pso).StringResult);

            return nodesNumbers;
        }

        /// <summary>
        /// Uses a separate transaction from the jig's _tr. The texts are returned in
        /// attribute-collection order.
        /// </summary>
        private List<string> GetBlockAttribute(BlockReference node)
        {
            List<string> paths = new List<string>();
            using (Transaction tr = _db.TransactionManager.StartTransaction())
            {
                foreach (ObjectId attId in node.AttributeCollection)
                {
                    AttributeReference attRef = tr.GetObject(attId, OpenMode.ForWrite) as AttributeReference;
                    if (attRef != null)
                    {
                        paths.Add(attRef.TextString);                        
                    }
                }
                tr.Commit();
            }

            return paths;
        }

        /// <summary>
        /// Zero is accepted and negative values are refused. The returned value is taken without
        /// checking the prompt status.
        /// </summary>
        private double GetLineLenghtBetweenDoubleNodes(List<string> nodeNumbers)
        {
            PromptDoubleOptions pdo = new($@"Insert Pipe Lenght Between {nodeNumbers[0]} and {nodeNumbers[1]} In Double Nodes");
            pdo.AllowNegative = false;
            pdo.AllowZero = true;         

            return _ed.GetDouble(pdo).Value;
        }

        #endregion

        #region Overrides - JIGGING
        /// <summary>
        /// Each redraw re-applies every attribute definition with the reference's current transform
        /// and re-aligns it, so the text follows the block.
        /// </summary>
        protected override bool WorldDraw(WorldDraw draw)
        {
            var geo = draw.Geometry;

            if (geo != null)
            {
                if (blkRef.AttributeCollection.Count > 0)
                {
                    foreach (ObjectId attId in this.blkRef.AttributeCollection)
                    {
                        var attRef = _tr.GetObject(attId, OpenMode.ForRead) as AttributeReference;

                        if (attRef != null)
                        {
                            attRef.UpgradeOpen();
                            ObjectId defId = this._atts[attRef.ObjectId];
                            var attDef = _tr.GetObject(defId, OpenMode.ForRead) as AttributeDefinition;

                            attRef.SetAttributeFromBlock(attDef, blkRef.BlockTransform);

                            attRef.AdjustAlignment(blkRef.Database);
                        }
                    }
                }

                Transform = Matrix3d.Displacement(dragPoint.GetAsVector());

                // The push and pop must stay paired, so that only the block is drawn displaced by
                // the drag point.
                geo.PushModelTransform(Transform);

                geo.Draw(blkRef);

                geo.PopModelTransform();
            }
            return true;
        }

        /// <summary>
        /// The keywords offered depend on the current node type, so a Single node offers DoubleNode
        /// and a Double node offers SIngleNode.
        /// </summary>
        protected override SamplerStatus Sampler(JigPrompts prompts)
        {
            var opts = new JigPromptPointOptions();
            opts.UserInputControls = UserInputControls.Accept3dCoordinates;
            opts.UserInputControls = UserInputControls.NullResponseAccepted;

            if (_nodeType == "Single")
            {
                opts.SetMessageAndKeywords("\nInsert Node or [SCale/REnumber/DoubleNode/Undo]", "Scale ReNumber DoubleNode Undo");
            }
            else
            {
                opts.SetMessageAndKeywords("\nInsert Node or [Scale/REnumber/SIngleNode/Undo]", "Scale ReNumber SIngleNode Undo");
            }

            PromptPointResult pointResult = prompts.AcquirePoint(opts);

            // An unchanged point returns NoChange, which tells Drag to skip redrawing.
            if (pointResult.Value.IsEqualTo(dragPoint))
            {
                return SamplerStatus.NoChange;
            }

            dragPoint = pointResult.Value;

            return SamplerStatus.OK;
        }
        #endregion
    }
}
