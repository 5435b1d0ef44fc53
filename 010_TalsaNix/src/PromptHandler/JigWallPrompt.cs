/*
 * Builds the point prompt for each wall pick from the polyline's vertex count, which includes the
 * vertex following the cursor. With one vertex the start point is requested. With two or three
 * vertices only Undo is offered; from four, meaning three placed points, Close is offered as well.
 */
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.DatabaseServices;

namespace TalsaNix.PromptHandler
{
    public class JigWallPrompt : IJigOptionPL
    {
        public JigPromptPointOptions GetPrompt(Polyline pl)
        {
            var options = new JigPromptPointOptions();
            if (pl.NumberOfVertices == 1)
            {
                options.Message = "\nStart point of wall's boundary: ";
            }
            else if (pl.NumberOfVertices > 3)
            {
                // The second argument is the space-separated keyword list that matches the
                // bracketed names in the message.
                options.SetMessageAndKeywords("\nSpecify next point or [Undo/Close]: ", "Undo Close");
            }
            else
            {
                options.SetMessageAndKeywords("\nSpecify next point:[Undo]", "Undo");
            }

            options.UserInputControls = UserInputControls.Accept3dCoordinates | UserInputControls.NullResponseAccepted |
                                        UserInputControls.NoNegativeResponseAccepted |
                                        UserInputControls.GovernedByOrthoMode;
            return options;
        }
    }
}
