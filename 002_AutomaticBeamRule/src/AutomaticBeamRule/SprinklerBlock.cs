/*
 * Collects sprinkler block references for the beam rule. SprinklerSelector.SelectOnScreen runs a
 * pick loop that highlights each chosen block and offers a keyword that reopens the input form.
 * Once something is picked, it also offers a keyword that swaps the picks for every block with the
 * last pick's name. SprinklerIds holds the result between calls. SelectTotalExisting instead
 * gathers every insert of the known sprinkler block names in one filtered SelectAll, and
 * SprinklerBlock just pairs two block ids.
 */
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using NSVLibUtils;

namespace AutomaticBeamRule;

public class SprinklerBlock
{
    public ObjectId OrdinaryBlock { get; }
    public ObjectId IntermidiateBlock { get; }
    public SprinklerBlock(ObjectId ordinaryBlock, ObjectId intermidiateBlock)
    {
        OrdinaryBlock = ordinaryBlock;
        IntermidiateBlock = intermidiateBlock;
    }
}

public class SprinklerSelector
{
    /// <summary>
    /// Filled by SelectOnScreen and left populated afterwards, since the finally block only
    /// unhighlights the entries.
    /// </summary>
    public ObjectIdCollection SprinklerIds = new ObjectIdCollection();

    /// <summary>
    /// This method select Sprinklers
    /// </summary>
    /// <returns>
    /// Whether the method has completed successfully
    /// </returns>
    public bool SelectOnScreen() //Method Of select Sprinkler on associated screen
    {
        var doc = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument;
        var db = doc.Database;
        var ed = doc.Editor;
        var peo = new PromptEntityOptions("\nSelect a sprinkler block reference:");
        peo.SetRejectMessage("\nSprinkler must be a block reference!");
        peo.AddAllowedClass(typeof(BlockReference), true);
        // AllowNone lets the user end picking with Enter, which is the only exit that makes the
        // method return true besides a successful select-similar.
        peo.AllowNone = true;
        peo.Keywords.Add("Input change");
        using (Transaction tr = db.TransactionManager.StartTransaction())
            try
            {

                PromptEntityResult per;
                do
                {

                    // Select similar is offered only after at least one pick, so the last entry of
                    // SprinklerIds exists when that keyword is chosen; the DisplayName scan keeps
                    // it from being added twice.
                    if (SprinklerIds.Count > 0)
                    {
                        bool addSimilar = false;
                        foreach (Keyword item in peo.Keywords)
                        {
                            if (item.DisplayName == "Select similar")
                                addSimilar = true;
                        }
                        if (!addSimilar)
                        {
                            peo.Keywords.Add("Select similar");
                            peo.AppendKeywordsToMessage = true;
                            peo.Keywords[0].Enabled = true;
                            peo.Keywords[0].Visible = true;
                        }
                    }
                    per = ed.GetEntity(peo);
                    if (per.Status == PromptStatus.Keyword)
                    {
                        // Input empties the picks, resets the keywords to the single input entry,
                        // and shows BeamRuleInputForm modally; continue then jumps to the loop
                        // condition, which keeps looping because StringResult is still Input.
                        if (per.StringResult == "Input")
                        {

                            SprinklerIds.Clear();
                            peo.Keywords.Clear();
                            peo.Keywords.Add("Input change");

                            var _SprinklerInputForm = new BeamRuleInputForm("Select Sprinkler");
                            _SprinklerInputForm.ShowDialog();
                            continue;
                        }
                        else
                        {
                            // Any other keyword is Select similar: the name of the most recently
                            // picked block becomes a block-name filter for a drawing-wide
                            // SelectAll.
                            BlockReference item = tr.GetObject(SprinklerIds[SprinklerIds.Count - 1], OpenMode.ForRead) as BlockReference;

                            TypedValue[] filter =
                            [
                                new TypedValue((int)DxfCode.BlockName,item.Name)
                            ];

                            SelectionFilter selFilter = new SelectionFilter(filter);
                            PromptSelectionResult psr = ed.SelectAll(selFilter);

                            if (psr.Status != PromptStatus.OK)
                            {
                                SprinklerIds.Clear();
                                throw new System.Exception("\nError during select similar sprinklers!");
                            }


                            // The picks are replaced, not extended, by all matches, which include
                            // the picked blocks themselves.
                            SprinklerIds = new ObjectIdCollection(psr.Value.GetObjectIds());
                            return true;

                        }
                    }
                    else if (per.Status == PromptStatus.OK)
                    {
                        // Opened for write before Highlight; the block stays highlighted until the
                        // finally block unhighlights every collected id.
                        BlockReference block = tr.GetObject(per.ObjectId, OpenMode.ForWrite) as BlockReference;
                        block.Highlight();
                        SprinklerIds.Add(per.ObjectId);
                        continue;
                    }

                } while (per.Status == PromptStatus.OK || per.StringResult == "Input");
                // The loop ends on Enter, Escape or an error, and only Enter (None) counts as
                // success.
                return per.Status == PromptStatus.None;
            }
            finally
            {
                // Runs on every exit, including the thrown exception, unhighlighting whatever ids
                // SprinklerIds holds at that point and committing the transaction.
                if (SprinklerIds.Count > 0)
                {
                    for (int i = 0; i < SprinklerIds.Count; i++)
                    {
                        BlockReference item = tr.GetObject(SprinklerIds[i], OpenMode.ForWrite) as BlockReference;
                        item.Unhighlight();
                    }
                }
                tr.Commit();
            }

    }

    /// <summary>
    /// This method select all sprinkler from exist in drawing
    /// </summary>
    /// <returns>
    /// List of sprinkler
    /// </returns>
    public static ObjectIdCollection SelectTotalExisting()
    {
        var sprinklerIds = new ObjectIdCollection();
        //Selecting Normal Sprinkler
        var totalBlockNames = BlockDefs.GetNSVSprinklerBlocks();

        //Selecting Custom Sprinkler
        totalBlockNames.AddRange(BlockDefs.GetUserSprinklerBlocks());

        //Selecting Pendent Sprinkler
        totalBlockNames.Add("NSVPENDENTTEMPSPRINKLER");
        totalBlockNames.Add("NSVSIDETEMPSPRINKLER");

        // Joining with commas makes the single BlockName filter accept any of the listed names.
        string allNames = string.Join(",", totalBlockNames);

        TypedValue[] filter =
        [
           new TypedValue((int)DxfCode.BlockName,allNames)
        ];

        SelectionFilter selFilter = new SelectionFilter(filter);
        PromptSelectionResult psr = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor.SelectAll(selFilter);

        // When nothing is found, an empty collection is returned, never null.
        return psr.Status != PromptStatus.OK ? sprinklerIds : new ObjectIdCollection(psr.Value.GetObjectIds());
    }
}
