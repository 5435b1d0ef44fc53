/*
 * Produces the node number strings for a node, either by prompting the user in the AutoCAD editor
 * or by stepping a previous set of numbers forward. The constructor runs GetNodeNumbers at once
 * and stores the result in NodeIds, so the caller reads NodeIds and Cancel right after
 * construction. A Single node yields one string and a Double node yields two, top first and bottom
 * second. Stepping forward rewrites the given list in place through IncrementNumber, which bumps
 * the first run of digits in each string and keeps its width.
 */
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Exception = System.Exception;
using PelnoFen.Enums;
using System.Text.RegularExpressions;

namespace InsertNodeNumbering
{
    public class GetNodeID
    {
        #region Public Fields

        /// <summary>
        /// Result of the constructor's call; empty when the user cancelled or the node type matched
        /// no case.
        /// </summary>
        public List<string> NodeIds;
        /// <summary>
        /// Set to true when the user cancels any prompt; nothing in this class sets it back to
        /// false.
        /// </summary>
        public bool Cancel;

        #endregion

        #region Public Constructors

        public GetNodeID(Document doc, NodeType nodeType, bool newId, List<string> nodeIds)
        {
            // All prompting happens here, inside the constructor, so Cancel already holds its
            // final value once the object exists.
            NodeIds = GetNodeNumbers(doc, nodeType, newId, nodeIds);
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// With newId true the user is prompted and nodeIds is ignored; otherwise nodeIds is
        /// incremented and no prompt is shown.
        /// </summary>
        public List<string> GetNodeNumbers(Document doc, NodeType nodeType, bool newId, List<string> nodeIds)
        {
            List<string> nodesNumbers = new List<string>();
            if (newId == true)
            {
                // A NodeType value other than Single or Double leaves the list empty.
                switch (nodeType)
                {
                    case NodeType.Single:
                        nodesNumbers = GetSingleNodeNumber(doc);
                        break;

                    case NodeType.Double:
                        nodesNumbers = GetDoubleNodeNumber(doc);
                        break;


                }
            }
            else
                nodesNumbers  = IncreaseAttributeNumber(nodeIds, nodeType);
            
            return nodesNumbers;
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Re-prompts while the answer is an empty string, so it returns exactly one entry, or an
        /// empty list after Cancel.
        /// </summary>
        private List<string> GetSingleNodeNumber(Document doc)
        {
            List<string> nodesNumbers = new List<string>();
            var validInput = true;
            while (validInput == true)
            {
                PromptStringOptions pso = new PromptStringOptions("Insert Node Number");
                PromptResult psr = doc.Editor.GetString(pso);
                if (psr.Status == PromptStatus.Cancel)
                {
                    Cancel = true;
                    validInput = false;
                    break;
                }

                string nodeNumber = psr.StringResult;
                if (nodeNumber != "")
                {
                    nodesNumbers.Add(nodeNumber);
                    validInput = false;
                }
            }
            return nodesNumbers;
        }
        /// <summary>
        /// Asks for the top number, then the bottom number, and returns both in that order.
        /// </summary>
        private List<string> GetDoubleNodeNumber(Document doc)
        {
            try
            {
                List<string> nodesNumbers = new List<string>();
                var validInput = true;
                while (validInput == true)
                {
                    PromptStringOptions pso = new PromptStringOptions("");
                    pso.Message = "Insert Top Nodes number";
                    PromptResult psr = doc.Editor.GetString(pso);
                    if (psr.Status == PromptStatus.Cancel)
                    {
                        Cancel = true;
                        validInput = false;
                        break;
                    }
                    string nodeNumber = psr.StringResult;
                    if (nodeNumber != "")
                    {
                        nodesNumbers.Add(nodeNumber);
                        // The same options object is reused; only its message changes for the
                        // second prompt.
                        pso.Message = "Insert Bottom Nodes number";
                        PromptResult psrBottom = doc.Editor.GetString(pso);
                        // Cancelling at the bottom prompt drops the top number already taken, so a
                        // cancelled call returns an empty list.
                        if (psrBottom.Status == PromptStatus.Cancel)
                        {
                            Cancel = true;
                            nodesNumbers.Clear();
                            validInput = false;
                            break;
                        }
                        nodeNumber = psrBottom.StringResult;
                        // An empty bottom answer clears the list and the loop starts over at the
                        // top prompt, so the result is never half filled.
                        if (nodeNumber != "")
                        {
                            nodesNumbers.Add(nodeNumber);
                            validInput = false;
                        }
                        else
                            nodesNumbers.Clear();
                    }
                }
                return nodesNumbers;
            }
            catch (Exception)
            {

                throw;
            }
        }

        /// <summary>
        /// Returns the text of each attribute on the block reference, in the order of its attribute
        /// collection; ids that do not open as AttributeReference are skipped.
        /// </summary>
        public List<string> GetBlockAttribute(BlockReference nodeBlkRef, Document doc)
        {
            List<string> attributes = new List<string>();

            using (Transaction tr = doc.Database.TransactionManager.StartTransaction())
            {
                foreach (ObjectId id in nodeBlkRef.AttributeCollection)
                {
                    AttributeReference attRef = tr.GetObject(id, OpenMode.ForWrite) as AttributeReference;
                    if (attRef != null)
                        attributes.Add(attRef.TextString);
                }
                tr.Commit();
            }
            return attributes;
        }

        /// <summary>
        /// For Single only the first entry is used; any other type needs at least two entries. The
        /// passed list itself is changed and returned.
        /// </summary>
        private List<string> IncreaseAttributeNumber(List<string> nodesNumbers, NodeType nodeType)
        {
            if (nodeType == NodeType.Single)
            {
                nodesNumbers[0] = IncrementNumber(nodesNumbers[0]);
            }
            else
            {
                // Keeps only the letters of each entry, e.g. "N12" gives "N", to tell whether both
                // numbers share one prefix.
                var firstLetter = new string(nodesNumbers[0].Where(c => char.IsLetter(c)).ToArray());

                var secondLetter = new string(nodesNumbers[1].Where(c => char.IsLetter(c)).ToArray());

                if (firstLetter == secondLetter)
                {
                    // Same prefix: both new numbers follow on after the bottom one, e.g.
                    // ["N1","N2"] becomes ["N3","N4"], so consecutive pairs never reuse a number.
                    var secondDigit = IncrementNumber(nodesNumbers[1]);
                    var firstDigit = IncrementNumber(secondDigit);
                    nodesNumbers[0] = secondDigit;
                    nodesNumbers[1] = firstDigit;
                }
                else
                {
                    // Different prefixes are stepped independently, e.g. ["T1","B1"] becomes
                    // ["T2","B2"].
                    nodesNumbers[0] = IncrementNumber(nodesNumbers[0]);
                    nodesNumbers[1] = IncrementNumber(nodesNumbers[1]);
                }

            }
            return nodesNumbers;
        }
        /// <summary>
        /// Only the first run of digits changes and the rest of the text stays, e.g. "N009-2" gives
        /// "N010-2" and "A99" gives "A100", since the D format pads but never truncates.
        /// </summary>
        public static string IncrementNumber(string input)
        {
            Regex regex = new Regex(@"\d+");

            var matches = regex.Matches(input);

            // A digit run too long for an int makes int.Parse throw OverflowException instead of
            // returning the input.
            if (matches.Count > 0)
            {
                // Get the first number sequence found
                string numPart = matches[0].Value;

                // Parse the number and increment it
                int number = int.Parse(numPart);
                number++;

                // Preserve leading zeros by formatting with the same length
                string incrementedNum = number.ToString("D" + numPart.Length);

                // Replace the original number with the incremented one
                int start = matches[0].Index;
                return input.Substring(0, start) + incrementedNum + input.Substring(start + numPart.Length);
            }

            // Return the input as-is if no numbers are found
            return input;
        }
        #endregion
    }
}
