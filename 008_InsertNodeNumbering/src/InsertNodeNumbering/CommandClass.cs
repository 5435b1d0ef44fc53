/*
 * Runs the NIN command, which places numbered node blocks one after another and records the
 * connection between each new node and the previous or chosen one in a table form. After an
 * initialisation check and a unit prompt, it makes sure the node definitions exist, hides objects
 * through PrettyPipe and enters a loop. Each pass opens a transaction, inserts a node reference,
 * gets ids through GetNodeID unless a connector is being continued, attaches attributes and drags
 * the node with NodeJig. Only an accepted placement commits; keyword and cancel outcomes let the
 * transaction abort, which discards that pass's reference. Hidden objects are shown again in the
 * finally block.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using Microsoft.Office.Interop.Excel;

using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.ApplicationServices;

using Application = Autodesk.AutoCAD.ApplicationServices.Application;
using PelnoFen;
using NorbeDor;

[assembly: CommandClass(typeof(InsertNodeNumbering.CommandClass))]

namespace InsertNodeNumbering
{
    public class CommandClass
    {
        /// <summary>
        /// Node ids kept across loop passes. GetNodeID receives the current list and its result
        /// replaces it; while isConnector is set, the previous ids are reused without prompting.
        /// </summary>
        private List<string> _nodeIds = new();
        [CommandMethod("NIN")]
        public void Main()
        {
            // If the initialisation call throws, the command ends silently before touching the
            // drawing.
            bool isNSVToolsInitialized = true;
            try
            {
                Initialize.INITIALIZE(Enums.AppsNames.NSVTools_Commands);
            }
            catch
            {
                isNSVToolsInitialized = false;
            }

            if (!isNSVToolsInitialized) return;
            
            // Starts as an empty collection so the finally block has something to pass to
            // PrettyPipe.Show when the command leaves before Hide runs, such as after a cancelled
            // unit prompt.
            var erasedObjectIDs = new ObjectIdCollection();
            Document acDoc = Application.DocumentManager.MdiActiveDocument;

            try
            {
                Editor ed = acDoc.Editor;
                Database db = acDoc.Database;

                bool lockState = false;
                new ListOfMaterial.LockOrUnlockLayers(acDoc, lockState);
                
                PromptKeywordOptions pirntDefaultOrNNumber = new("\nUnit:");
                pirntDefaultOrNNumber.Keywords.Add("Imperial");
                pirntDefaultOrNNumber.Keywords.Add("Metric");
                pirntDefaultOrNNumber.Keywords.Default = "Imperial";

                var defStartOrNStart = ed.GetKeywords(pirntDefaultOrNNumber);

                if (defStartOrNStart.Status == PromptStatus.Cancel)
                {
                    return;
                }

                // Enter accepts the default "Imperial"; any result other than "Imperial" is
                // treated as Metric.
                Enums.Unit unit = defStartOrNStart.StringResult == "Imperial" ?
                    Enums.Unit.Imperial : Enums.Unit.Metric;

                // Creates the SingleNode and DoubleNode definitions if the drawing lacks them;
                // this must happen before the loop, which inserts references to them.
                BlockDef blockDef = new(db);
                
                erasedObjectIDs = PrettyPipe.Hide(acDoc);
                bool singleNode = true, nodeID = true;
                // Holds the node that the next placement connects from; after each connection the
                // older entry is removed so only the newest remains.
                List<BlockReference> selectedNode = new();
                // Row index in the table, carried from one FindConnectionBetweenNodes call into
                // the next.
                int connectorNum = 0;
                formTable formTable = new(unit);
                bool isConnector = false;
                double scale = 1;
                bool isJigFinished = true;
                while (isJigFinished)
                {
                    using (Transaction tr = db.TransactionManager.StartTransaction())
                    {
                        BlockTableRecord currSpace = tr.GetObject(db.CurrentSpaceId, OpenMode.ForWrite) as BlockTableRecord;
                        ObjectId element = singleNode?blockDef.SingleBlkDef:blockDef.DoubleBlkDef;
                        NodeType nodeType = singleNode ? NodeType.Single : NodeType.Double;

                        BlockReference blkRef = new(Point3d.Origin, element);//blkref for number
                        // Checked after the reference is created but before it is appended, so
                        // closing the form ends the loop without adding anything; leaving the
                        // using block aborts the transaction.
                        if (formTable.Close)
                        {
                        	isJigFinished = false;
                            break;
                        }
                        // Imperial multiplies the running scale by 0.0393, so a scale of 2 gives
                        // factors of 0.0786; Metric uses the scale as it is.
                        if (unit == Enums.Unit.Imperial)
                        {
                            blkRef.ScaleFactors = new Scale3d(0.0393 * scale);
                        }
                        else
                        {
                            blkRef.ScaleFactors = new Scale3d(scale);
                        }
                        blkRef.Layer = "NSVLayout";
                        // The scale is set first and the UCS transform applied after it, so the
                        // block is oriented and placed in the user's current coordinate system.
                        blkRef.TransformBy(ed.CurrentUserCoordinateSystem);
                        currSpace.AppendEntity(blkRef);
                        tr.AddNewlyCreatedDBObject(blkRef, true);

                        // When a connector is being continued, the id prompt is skipped and the
                        // ids from the previous pass are reused.
                        if (!isConnector)
                        {
                            GetNodeID getNodeId = new (acDoc, nodeType, nodeID, _nodeIds);
                            // Cancelling the id prompt closes the table form and returns; the
                            // finally block still restores the hidden objects.
                            if (getNodeId.Cancel)
                            {
	                            ((Form)formTable).Close();
                                return;
                            }
                            _nodeIds = getNodeId.NodeIds;
                        }

                        // Thrown when no ids are available; the outer catch turns it into the
                        // "Operation failed" alert.
                        if (_nodeIds.Count == 0) throw new NullReferenceException("No attribute set");

                        var dicAttRef = new Dictionary<ObjectId, ObjectId>();
                        // The returned map ties the new reference's attributes to their
                        // definitions and is handed to the jig.
                        dicAttRef = Attributes.Assign(blkRef, tr, acDoc, _nodeIds);
                       
                        NodeJig nodeJig = new (ed.CurrentUserCoordinateSystem, tr, blkRef, dicAttRef, singleNode);
                        var jigRes = nodeJig.Run(ed);

                        switch (jigRes.Status)
                        {
                            case PromptStatus.Keyword:
                                switch (jigRes.StringResult)
                                {
                                    // S lets the user pick an existing node to continue from, and
                                    // the pick replaces the stored start node so the next
                                    // placement connects to it. With no pick, isConnector is still
                                    // set, so the next pass reuses the ids. This pass does not
                                    // commit, so its reference is discarded.
                                    case "S":

                                        PromptEntityOptions singleNodeSeletction = new ("\nSelect Node you want to continue");
                                        singleNodeSeletction.SetRejectMessage("Unacceptable Object");
                                        singleNodeSeletction.AddAllowedClass(typeof(BlockReference), true);
                                        singleNodeSeletction.AllowNone = true;

                                        PromptEntityResult nodeRes = ed.GetEntity(singleNodeSeletction);

                                        switch (nodeRes.Status)
                                        {
                                            case PromptStatus.None:
                                            case PromptStatus.Cancel:
                                                isConnector = true;
                                                break;
                                            case PromptStatus.OK:
                                                if (nodeRes.ObjectId != ObjectId.Null)
                                                {
                                                    ObjectId id = nodeRes.ObjectId;
                                                    BlockReference startNode = tr.GetObject(id, OpenMode.ForRead)
                                                        as BlockReference;
                                                    if (selectedNode.Count == 0)
                                                    {
                                                        selectedNode.Add(startNode);
                                                    }
                                                    else
                                                    {
                                                        selectedNode[0] = startNode;
                                                    }

                                                    isConnector = true;
                                                    nodeID = true;
                                                    break;
                                                }
                                                break;
                                            default:
                                                break;
                                        }
                                        
                                        break;
                                    case "D":
                                        singleNode = false;
                                        nodeID = true;
                                        nodeType = NodeType.Double;
                                        isConnector = false;
                                        continue;
                                    case "I":
                                        singleNode = true;
                                        nodeType = NodeType.Single;
                                        nodeID = true;
                                        isConnector = false;
                                        continue;
                                    case "SC":
                                        // A cancelled prompt leaves the scale as it is. The value
                                        // is multiplied into the running scale, so entries of 2
                                        // and then 3 give 6.
                                        var scaleRes = ed.GetDouble("Insert scale");
                                        if (scaleRes.Status == PromptStatus.OK)
                                        {
                                            scale *= scaleRes.Value;
                                        }
                                        isConnector = false;
                                        continue;
                                    // C asks for new ids on the next pass without changing the
                                    // node type or the connector state.
                                    case "C":
                                        nodeID = true;
                                        continue;
                                    default:
                                        break;
                                }
                                break;

                            default:
                                break;
                            // The placement is accepted: graphics are flushed, and the commit
                            // below keeps the reference.
                            case PromptStatus.Other:
                            case PromptStatus.OK:
                                db.TransactionManager.QueueForGraphicsFlush();
                                nodeID = false;
                                isConnector = false;

                                //add selected block to list
                                if (selectedNode.Count == 0)
                                {
                                    // The first placed node only becomes the start; no connection
                                    // is recorded yet.
                                    selectedNode.Add(blkRef);
                                }
                                else
                                {
                                    // With a previous node stored, index 1 is the new node and
                                    // index 0 is the node it connects from. The connector row is
                                    // written, the older node is dropped so the new one becomes
                                    // the next start, and the form is shown again.
                                    selectedNode.Add(blkRef);
                                    if (!formTable.Close)
                                    {
                                        var FCBN = new JIGBlockRef.FindConnectionBetweenNodes(
                                        selectedNode[1], selectedNode[0], acDoc, formTable, connectorNum, unit);
                                        connectorNum = FCBN.RowIndex;


                                        selectedNode.RemoveAt(0);

                                        Application.ShowModelessDialog(formTable);
                                    }
                                }
                                tr.Commit();
                                break;
                            // Cancelling the jig closes the form and stops the loop; if the form
                            // was already closed, the check at the top of the next pass ends the
                            // loop instead.
                            case PromptStatus.Cancel:
                                if (!formTable.Close)
                                {
                                    formTable.ClosedForm();
                                    isJigFinished = false;
                                }
                                break;
                        }
                    }
                }
            }

            catch (System.Exception)
            {
                // Any exception, including the missing-id one above, is reported with a single
                // alert and ends the command.
                Application.ShowAlertDialog("Operation failed");
                return;
            }
            finally
            {
                // Runs on every exit path, so objects hidden by PrettyPipe.Hide are shown again
                // even after a cancel or a failure.
                _ = PrettyPipe.Show(acDoc, erasedObjectIDs);
            }
        }
    }
}
