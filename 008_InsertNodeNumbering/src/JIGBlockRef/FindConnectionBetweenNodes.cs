/*
 * Works out which node numbers a newly placed node connects to, and writes a row for each pipe run
 * into the form table. The construction does all the work: FindConnection reads both references'
 * attribute texts, asks which number of any DoubleNode is joined when that is ambiguous, takes the
 * length from Pipe, and adds rows through formTable.AddIntoTable. RowIndex then holds the next
 * free row. Each row written advances the row index by one. For example, DoubleNode after
 * DoubleNode starting at row 5 writes rows 5 and 6 and returns 7.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using PelnoFen;
using System.Collections.Generic;

namespace JIGBlockRef
{
    // Inside the namespace, so that Pipe is this part's class rather than PipeApp's namespace Pipe.
    using InsertNodeNumbering;

    public class FindConnectionBetweenNodes
    {
        Document _doc;
        Editor _ed;
        


        public List<FormInput> FormInputs;
        public int RowIndex;

        /// <summary>
        /// Despite its name, presentNodeAttributes holds the previous node's texts.
        /// presentBlockAttributes holds the current node's texts.
        /// </summary>
        private List<Node> nodes { get; set; }

        public FindConnectionBetweenNodes(BlockReference presentNode, BlockReference previousNode,Document doc, formTable form, int rowIndex,Enums.Unit unit)
        {
            _doc = doc;
            _ed = doc.Editor;
            RowIndex = FindConnection(presentNode, previousNode, form,rowIndex, unit);
           
        }

        private int FindConnection(BlockReference presentNode, BlockReference previousNode, formTable form, int rowIndex, Enums.Unit unit)
        {
            double pipeLength = 0;
            FormInput formInput = new FormInput();
            var presentNodeAttributes = Attributes.GetBlockAttribute(previousNode, _doc);
            var presentBlockAttributes = Attributes.GetBlockAttribute(presentNode, _doc);
            List<FormInput> forms = new();
            string presentBlock = presentNode.Name;

            switch (presentBlock)
            {
                case "SingleNode":
                    // A SingleNode connects directly to a previous SingleNode. After a DoubleNode,
                    // the user picks which of its two numbers the pipe starts from.
                    switch (previousNode.Name)
                    {
                        case "SingleNode":
                            pipeLength = Pipe.GetPipesLenghtBetweenNodes(presentNodeAttributes[0], presentBlockAttributes[0],_doc, unit);
                            formInput.Col1 = presentNodeAttributes[0];
                            formInput.Col2 = presentBlockAttributes[0];
                            formInput.Col3 = pipeLength;
                            formInput.RowIndex = rowIndex;
                            form.AddIntoTable(formInput);
                            rowIndex++;
                            break;
                        case "DoubleNode":
                            PromptKeywordOptions pko = new PromptKeywordOptions("\nWhich Double Node Id is Connected to current Node " + presentBlockAttributes[0] + "?");
                            pko.Keywords.Add(presentNodeAttributes[0].ToString());
                            pko.Keywords.Add(presentNodeAttributes[1].ToString());
                            var pkr = _ed.GetKeywords(pko);
                            // Leaving on a failed prompt writes no row and returns rowIndex
                            // unchanged.
                            if (pkr.Status != PromptStatus.OK)
                                break;
                            var connectedNode = pkr.StringResult;
                            pipeLength = Pipe.GetPipesLenghtBetweenNodes(connectedNode, presentBlockAttributes[0],_doc, unit);
                            formInput.Col1 = connectedNode;
                            formInput.Col2 = presentBlockAttributes[0];
                            formInput.Col3 = pipeLength;
                            formInput.RowIndex = rowIndex;
                            form.AddIntoTable(formInput);
                            forms.Add(formInput);
                            rowIndex++;
                            break;
                    }
                    break;
                // A DoubleNode writes the connecting run and then a second row for the run between
                // its own two numbers. The same FormInput object is refilled for that second row
                // after the first has been added.
                case "DoubleNode":
                    switch (previousNode.Name)
                    {
                        case "SingleNode":
                            PromptKeywordOptions pko = new PromptKeywordOptions("\nWhich Double Node Id is Connected to previous Node " + presentNodeAttributes[0] + "?");
                            pko.Keywords.Add(presentBlockAttributes[0].ToString());
                            pko.Keywords.Add(presentBlockAttributes[1].ToString());
                            var pkr = _ed.GetKeywords(pko);
                            if (pkr.Status != PromptStatus.OK)
                                break;
                            var connectedNode1 = pkr.StringResult;
                            pipeLength = Pipe.GetPipesLenghtBetweenNodes(presentNodeAttributes[0], connectedNode1, _doc, unit);
                            formInput.Col1 = presentNodeAttributes[0];
                            formInput.Col2 = connectedNode1;
                            formInput.Col3 = pipeLength;
                            formInput.RowIndex = rowIndex;
                            form.AddIntoTable(formInput);
                            rowIndex++;
                            forms.Add(formInput);
                            pipeLength = Pipe.LenghtBetweenDoubleNodes(presentBlockAttributes, _doc, unit);
                            formInput.Col1 = presentBlockAttributes[0];
                            formInput.Col2 = presentBlockAttributes[1];
                            formInput.Col3 = pipeLength;
                            formInput.RowIndex = rowIndex;
                            form.AddIntoTable(formInput);
                            rowIndex++;
                            forms.Add(formInput);
                            break;
                        case "DoubleNode":
                            // Both nodes are double here, so the user picks one current number and
                            // one previous number. The run is recorded from the previous number to
                            // the current one.
                            pko = new PromptKeywordOptions("\nWhich current double Node ids is Connected to previous double Node ids?");
                            pko.Keywords.Add((presentBlockAttributes[0]) ?? "");
                            pko.Keywords.Add((presentBlockAttributes[1]) ?? "");
                            pkr = _ed.GetKeywords(pko);
                            if (pkr.Status != PromptStatus.OK)
                                break;
                            var selectedCurrentBlockIds = pkr.StringResult;

                            pko = new PromptKeywordOptions("\nWhich previous double Node ids is Connected to current double Node ids?");
                            pko.Keywords.Add((presentNodeAttributes[0]) ?? "");
                            pko.Keywords.Add((presentNodeAttributes[1]) ?? "");
                            pkr = _ed.GetKeywords(pko);
                            if (pkr.Status != PromptStatus.OK)
                                break;
                            var selectedPrevBlockIds = pkr.StringResult;

                            pipeLength = Pipe.GetPipesLenghtBetweenNodes(selectedPrevBlockIds, selectedCurrentBlockIds,_doc, unit);
                            formInput.Col1 = selectedPrevBlockIds;
                            formInput.Col2 = selectedCurrentBlockIds;
                            formInput.Col3 = pipeLength;
                            formInput.RowIndex = rowIndex;
                            form.AddIntoTable(formInput);
                            rowIndex++;

                            pipeLength = Pipe.LenghtBetweenDoubleNodes(presentBlockAttributes,_doc, unit);
                            formInput.Col1 = presentBlockAttributes[0];
                            formInput.Col2 = presentBlockAttributes[1];
                            formInput.Col3 = pipeLength;
                            formInput.RowIndex = rowIndex;
                            form.AddIntoTable(formInput);
                            rowIndex++;
                            break;
                    }
                    break;
            }
            return rowIndex;
        }
    }
}
