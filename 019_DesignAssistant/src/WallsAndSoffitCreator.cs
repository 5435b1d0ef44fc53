/*
 * Asks for a point inside a room, or a keyword, and returns the walls and soffits for it, or null
 * on cancel or error. A picked point is first resolved by WallsAndSoffitFinder, and the result's
 * walls are also stored in Structures.Wall. D builds the structure with no point. S raises
 * FormLoader.ShowForm, and every keyword other than D prompts again.
 */
using System;
using Autodesk.AutoCAD.ApplicationServices.Core;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.Geometry;

namespace Design_Assistant
{
    public static class WallsAndSoffitCreator
    {
        public static WallsAndSoffits Create(bool considerSoffit = false, bool drawUnAligned = false)
        {
            Editor ed = Application.DocumentManager.MdiActiveDocument.Editor;
            PromptPointOptions ppo = new PromptPointOptions("\nPick a point inside a room or [Draw/Show Form]", "D S");
            ppo.AllowNone = false;
            PromptPointResult ppr = ed.GetPoint(ppo);

            switch (ppr.Status)
            {
                case PromptStatus.Error:
                case PromptStatus.Cancel:
                    return null;
            }

            if (ppr.Status == PromptStatus.Keyword)
            {
                if (ppr.StringResult == "D")
                {
                    try
                    {
                        return new WallsAndSoffits(considerSoffit, null, drawUnAligned);
                    }
                    catch (System.Exception)
                    {
                        return null;
                    }
                }

                if (ppr.StringResult == "S")
                {
                    FormLoader.ShowForm = true;
                }

                // Keywords other than D reprompt by recursion, one level per keyword entered.
                return Create(considerSoffit, drawUnAligned);
            }

            if (ppr.Status == PromptStatus.OK)
            {
                try
                {
                    var structure = WallsAndSoffitFinder.Find(ppr.Value, considerSoffit, false);
                    // A null result is reported, then reading RoomWalls throws, which sends it to
                    // the general catch like any other lookup failure.
                    if (structure == null)
                    {
                        ed.WriteMessage("\nhandle null keyword. did you escape or clicked on an empty area?");
                    }
                    Structures.Wall = structure.RoomWalls;
                    return structure;
                }
                catch (OperationCanceledException)
                {
                    return null;
                }
                catch (System.Exception)
                {
                    // The fallback builds the structure from the picked point. Cancellation there
                    // gives null; other exceptions propagate.
                    try
                    {
                        WallsAndSoffits structure = new WallsAndSoffits(considerSoffit, ppr.Value, drawUnAligned);
                        Structures.Wall = structure.RoomWalls;
                        return structure;
                    }
                    catch (OperationCanceledException)
                    {
                        return null;
                    }
                }
            }
            // Reached for prompt statuses not handled above.
            throw new System.Exception("could not create walls or soffit");
        }
    }
}
