/*
 * Contract building jig point-prompt options from a given Polyline, one implementation per option.
 */
using Autodesk.AutoCAD.EditorInput;
using Autodesk.AutoCAD.DatabaseServices;

namespace TalsaNix.PromptHandler
{
    public interface IJigOptionPL
    {
        JigPromptPointOptions GetPrompt(Polyline pl);
    }
}
