/*
 * Records pipe runs between numbered node blocks as rows in an Excel worksheet. The first
 * constructor reads the attribute numbers of two block references and branches on the names
 * "SingleNode" and "DoubleNode". It asks the user through editor keyword prompts which numbers are
 * joined, then measures each pipe by picking lines and polylines or by typing a value. Each result
 * becomes a row of from-number, to-number and converted length. The second constructor writes one
 * given row with no drawing access. The Excel application and sheet are held in static fields that
 * each constructor overwrites, and the next free row is handed from call to call and left in
 * _rowIndex.
 */
using Application = Microsoft.Office.Interop.Excel.Application;
using _Workbook = Microsoft.Office.Interop.Excel._Workbook;
using _Worksheet = Microsoft.Office.Interop.Excel._Worksheet;
using AcAps = Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using System.Collections.Generic;
using System.Linq;

namespace InsertNodeNumbering;

public class FindNodeConnectionandInsertToExcel
{
    /// <summary>
    /// These three are set only by the drawing constructor. The row-only constructor leaves them
    /// null, so GetInfo and the prompt helpers work only after the first constructor.
    /// </summary>
    readonly AcAps.Document _dwg;
    readonly Database _db;
    readonly Editor _ed;

    /// <summary>
    /// Static, so every instance shares the Excel objects that the most recently built instance
    /// assigned.
    /// </summary>
    public static Application excelApp;
    public static _Workbook wbk;
    public static _Worksheet wsh;

    readonly BlockReference _presentNode;
    readonly BlockReference _previousNode;
    /// <summary>
    /// Divisor applied to drawn lengths before writing. A drawn length of 2500 with 1000 becomes
    /// 2.5 in column 3.
    /// </summary>
    readonly double _unitCovert;
    /// <summary>
    /// After construction this holds the next free row, or 0 if the last Excel write failed.
    /// </summary>
    public int _rowIndex = 2;


    /// <summary>
    /// The assignments must precede GetInfo, because it reads _db, _ed, wsh and _unitCovert. All
    /// prompting and writing happen inside this constructor.
    /// </summary>
    public FindNodeConnectionandInsertToExcel(AcAps.Document dwg, BlockReference presentNode, BlockReference previousNode, int rowIndex, string nodeType, Microsoft.Office.Interop.Excel.Application application, Microsoft.Office.Interop.Excel._Worksheet Worksheet, double unitConvert)
    {
        _dwg = dwg;
        _db = _dwg.Database;
        _ed = _dwg.Editor;
        excelApp = application;
        wsh = Worksheet;

        _presentNode = presentNode;
        _previousNode = previousNode;
        _unitCovert = unitConvert;
        _rowIndex = GetInfo(rowIndex);
    }

    public FindNodeConnectionandInsertToExcel(string col1, string col2, double pipeLenght, int rowIndex, Application application, _Worksheet Worksheet, double unitConvert)
    {
        excelApp = application;
        wsh = Worksheet;
        _unitCovert = unitConvert;
        _rowIndex = FillExcelRow(col1, col2, pipeLenght, rowIndex);
    }

    /// <summary>
    /// Attribute texts are taken in collection order, and index 0 and index 1 serve as the node
    /// numbers, so a DoubleNode needs at least two attributes. A block name other than the two
    /// handled writes nothing and returns rowIndex unchanged. Each FillExcelRow call receives the
    /// row returned by the call before it.
    /// </summary>
    private int GetInfo(int rowIndex)
    {
        double totalLenght;
        var presentNode = new List<string>();
        var previousNode = new List<string>();

        presentNode = GetBlockAttribute(_presentNode);
        previousNode = GetBlockAttribute(_previousNode);

        #region Node connection between node info is gathered

        switch (_presentNode.Name)
        {
            case "SingleNode":
                switch (_previousNode.Name)
                {
                    case "SingleNode":
                        #region Singlenode connect node single node
                        // Single to single gives one pipe and one row, previous number first.
                        totalLenght = GetLinesBetweenNodes(previousNode[0], presentNode[0]);
                        rowIndex = FillExcelRow(previousNode[0], presentNode[0], totalLenght, rowIndex);

                        break;
                    #endregion

                    case "DoubleNode":

                        #region get connected node into double node
                        // The previous node is double, so the user picks which of its two numbers
                        // the pipe leaves from.
                        var info = (connectPrevious: "", connectPresent: "");

                        var keyOption = new PromptKeywordOptions("\nWhich Previous Nodes is Connected to current Node?");
                        keyOption.Keywords.Add(previousNode[0].ToString());
                        keyOption.Keywords.Add(previousNode[1].ToString());
                        info.connectPrevious = _ed.GetKeywords(keyOption).StringResult;
                        totalLenght = GetLinesBetweenNodes(info.connectPrevious, presentNode[0]);
                        rowIndex = FillExcelRow(info.connectPrevious, presentNode[0], totalLenght, rowIndex);
                        #endregion

                        break;
                    default:
                        break;
                }
                break;

            case "DoubleNode":

                switch (_previousNode.Name)
                {
                    case "SingleNode":
                        #region two nodes SingleNode and double node is connecting

                        // Previous single to present double: the user picks the joined present
                        // number, and that pipe is written first. A second row then records the
                        // pipe inside the double node between its own two numbers, with a typed
                        // length.
                        var modPresentNodes = new PromptKeywordOptions("\nWhich current Nodes is Connected to Previous Node?");
                        modPresentNodes.Keywords.Add(presentNode[0].ToString());
                        modPresentNodes.Keywords.Add(presentNode[1].ToString());
                        var connectPresentNode = _ed.GetKeywords(modPresentNodes).StringResult;

                        totalLenght = GetLinesBetweenNodes(previousNode[0], connectPresentNode);
                        rowIndex = FillExcelRow(previousNode[0], connectPresentNode, totalLenght, rowIndex);

                        totalLenght = GetLineLenghtBetweenDoubleNodes(presentNode);
                        rowIndex = FillExcelRow(presentNode[0], presentNode[1], totalLenght, rowIndex);

                        break;
                        #endregion
                    case "DoubleNode":

                        #region double nodes are connecting

                        // Double to double: the user picks the present number and then the
                        // previous number it joins. The two remaining numbers may form a second
                        // pipe, confirmed by Yes or No. The internal pipe of the present node is
                        // always written last.
                        var innerBlockInfo = (connectPresentNode: "", connectPreviousNode: "");

                        modPresentNodes = new PromptKeywordOptions("\nWhich current Nodes is Connected to Previous Node?");
                        modPresentNodes.Keywords.Add(presentNode[0].ToString());
                        modPresentNodes.Keywords.Add(presentNode[1].ToString());
                        innerBlockInfo.connectPresentNode = _ed.GetKeywords(modPresentNodes).StringResult;

                        var modPreviousNodes = new PromptKeywordOptions($"\nWhich Previous Nodes is Connected to {innerBlockInfo.connectPresentNode}");
                        modPreviousNodes.Keywords.Add(previousNode[0].ToString());
                        modPreviousNodes.Keywords.Add(previousNode[1].ToString());
                        innerBlockInfo.connectPreviousNode = _ed.GetKeywords(modPreviousNodes).StringResult;


                        totalLenght = GetLinesBetweenNodes(innerBlockInfo.connectPreviousNode, innerBlockInfo.connectPresentNode);
                        rowIndex = FillExcelRow(innerBlockInfo.connectPreviousNode, innerBlockInfo.connectPresentNode, totalLenght, rowIndex);

                        // Filtering by text removes every entry equal to the chosen number. With
                        // present [12, 13] and 12 chosen, the leftover list is [13].
                        var leftOverPresentNode = presentNode.Where(item => item != innerBlockInfo.connectPresentNode).ToList();
                        var leftOverPreviousNode = previousNode.Where(item => item != innerBlockInfo.connectPreviousNode).ToList();
                        var promptKeywordOptions = new PromptKeywordOptions($"Is {leftOverPresentNode[0]} connected to {leftOverPreviousNode[0]}?");
                        promptKeywordOptions.Keywords.Add("Yes");
                        promptKeywordOptions.Keywords.Add("No");

                        // Any result other than "Yes" skips the cross row and goes straight to the
                        // internal pipe.
                        if (_ed.GetKeywords(promptKeywordOptions).StringResult == "Yes")
                        {
                            totalLenght = GetLinesBetweenNodes(leftOverPreviousNode[0], leftOverPresentNode[0]);
                            rowIndex = FillExcelRow(leftOverPreviousNode[0], leftOverPresentNode[0], totalLenght, rowIndex);
                        }

                        totalLenght = GetLineLenghtBetweenDoubleNodes(presentNode);
                        rowIndex = FillExcelRow(presentNode[0], presentNode[1], totalLenght, rowIndex);

                        break;
                        #endregion
                    default:
                        break;
                }
                break;
            default:
                break;
        }

        #endregion

        return rowIndex;
    }

    /// <summary>
    /// Writes col1 and col2 into columns 1 and 2, and the length divided by _unitCovert into column
    /// 3, then returns rowIndex + 1. Any exception, such as the workbook having been closed, shows
    /// an alert and returns 0 instead of a row number.
    /// </summary>
    public int FillExcelRow(string col1, string col2, double pipeLenght, int rowIndex)
    {
        try
        {

            wsh.Cells[rowIndex, 1] = col1;
            wsh.Cells[rowIndex, 2] = col2;
            wsh.Cells[rowIndex, 3] = pipeLenght / _unitCovert;
            rowIndex++;
            // Makes Excel visible after every successful write, so the user sees rows appear.
            excelApp.Visible = true;
        }
        catch (System.Exception)
        {
            AcAps.Core.Application.ShowAlertDialog("Excel is closed");
            return 0;
        }
        return rowIndex;
    }

    /// <summary>
    /// Returns the TextString of each attribute reference on the block in collection order. Entries
    /// that do not open as AttributeReference are skipped.
    /// </summary>
    private List<string> GetBlockAttribute(BlockReference node)
    {
        var atributes = new List<string>();
        using (var tr = _db.TransactionManager.StartTransaction())
        {
            foreach (ObjectId id in node.AttributeCollection)
            {
                var tagref = tr.GetObject(id, OpenMode.ForWrite) as AttributeReference;

                if (tagref != null)
                {
                    atributes.Add(tagref.TextString);
                }
            }
            tr.Commit();
        }

        return atributes;
    }

    /// <summary>
    /// Negative input is refused and zero is accepted, for a pipe of no length inside the node.
    /// </summary>
    private double GetLineLenghtBetweenDoubleNodes(List<string> nodeNumbers)
    {
        PromptDoubleOptions pdo = new($"Insert Pipe Lenght Between {nodeNumbers[0]} and {nodeNumbers[1]} In Double Nodes");
        pdo.AllowNegative = false;
        pdo.AllowZero = true;
        return _ed.GetDouble(pdo).Value;
    }

    /// <summary>
    /// Adds to the starting value the Length of each Line or Polyline id and skips other entity
    /// types. Starting at 0 with a 1200 line and an 800 polyline, the result is 2000. Each id is
    /// opened in its own open-close transaction.
    /// </summary>
    private double CalculatePipeLenghtBetweenNodes(ObjectIdCollection pipeIds, double pipeLenght)
    {

        foreach (ObjectId objectId in pipeIds)
        {
            using (var tr = _db.TransactionManager.StartOpenCloseTransaction())
            {
                var entity = tr.GetObject(objectId, OpenMode.ForRead) as Entity;

                if (entity != null)
                {
                    switch (entity)
                    {
                        case Line line:
                            pipeLenght += line.Length;
                            break;
                        case Polyline poly:
                            pipeLenght += poly.Length;
                            break;
                        default: continue;
                    }
                }
            }
        }

        return pipeLenght;
    }

    /// <summary>
    /// Lets the user pick pipes one at a time, highlighting each pick, until Enter or Cancel, then
    /// returns their summed length. Choosing the InsertLenght keyword returns the typed value at
    /// once. That skips both the summing and the un-highlighting below, so earlier picks are
    /// neither counted nor cleared.
    /// </summary>
    private double GetLinesBetweenNodes(string previousNode, string currentNode)
    {
        var pipeIds = new ObjectIdCollection();
        double pipeLenght = 0;

        while (true)
        {
            using (var tr = _db.TransactionManager.StartOpenCloseTransaction())
            {

                // define the selection options
                var options = new PromptEntityOptions($"\nSelect pipes between {previousNode} and {currentNode} ");
                // The AutoCAD API requires SetRejectMessage to be called before AddAllowedClass.
                options.SetRejectMessage("\nUnknown object");
                options.SetMessageAndKeywords($"\nSelect pipes between {previousNode} and {currentNode} or [InsertLenght]", "InsertLenght");
                // The true argument means exact match, so only Line and Polyline themselves are
                // accepted, not derived types.
                options.AddAllowedClass(typeof(Line), true);
                options.AddAllowedClass(typeof(Polyline), true);
                // Lets a bare Enter end picking with PromptStatus.None.
                options.AllowNone = true;
                options.AllowNone = true;
                options.AllowObjectOnLockedLayer = true;

                // now actually get the user selection
                var session = _ed.GetEntity(options);


                if (session.Status == PromptStatus.Keyword)
                {
                    #region IF USER want to provid pipe lenght manually 
                    var pipeLenght_ = _ed.GetDouble($"\nInsert Pipe Lenght Between {previousNode} and {currentNode}").Value;
                    pipeLenght += pipeLenght_;

                    return pipeLenght;
                    #endregion
                }
                else
                {

                    // The object is opened only when an id came back, so a keyword, Enter or
                    // cancel does not open anything.
                    if (session.ObjectId != ObjectId.Null)
                    {
                        var entity = tr.GetObject(session.ObjectId, OpenMode.ForRead) as Entity;
                        entity.Highlight();
                        _ed.UpdateScreen();
                    }

                    if (session.Status == PromptStatus.OK)
                    {

                        pipeIds.Add(session.ObjectId);

                    }
                    else if (session.Status == PromptStatus.Cancel || session.Status == PromptStatus.None)
                    {
                        // Leaves the loop. The using block disposes this transaction without
                        // committing, which is harmless because it only read.
                        break;
                    }
                }
                tr.Commit();
            }
        }

        #region Clean up, un-highlight the selected entities
        // Every pick stays highlighted until here, so the user can see what has been counted. Each
        // id is reopened to clear its highlight.
        foreach (ObjectId objectId in pipeIds)
        {
            using (var tr = _db.TransactionManager.StartOpenCloseTransaction())
            {
                var entity = tr.GetObject(objectId, OpenMode.ForRead) as Entity;
                entity.Unhighlight();
                _ed.UpdateScreen();
                tr.Commit();
            }
        }
        #endregion

        // With no picks the method returns 0 and never opens any entity.
        if (pipeIds.Count > 0)
        {
            pipeLenght = CalculatePipeLenghtBetweenNodes(pipeIds, pipeLenght);
        }

        return pipeLenght;
    }
}
