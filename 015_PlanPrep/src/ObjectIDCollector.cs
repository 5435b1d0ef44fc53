using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;

namespace PlanPrep
{
    /// <summary>
    /// Asks the user for the objects to keep. Cancel is set when the prompt is cancelled; ObjectIds stays
    /// null when nothing is selected.
    /// </summary>
    public class ObjectIDCollector
    {
        public bool Cancel;
        public ObjectIdCollection ObjectIds;

        public ObjectIDCollector(Document doc)
        {
            PromptSelectionOptions options = new PromptSelectionOptions();
            options.MessageForAdding = "\nSelect objects to keep: ";
            PromptSelectionResult result = doc.Editor.GetSelection(options);
            if (result.Status == PromptStatus.Cancel)
            {
                Cancel = true;
                return;
            }
            if (result.Status == PromptStatus.OK)
            {
                ObjectIds = new ObjectIdCollection(result.Value.GetObjectIds());
            }
        }
    }
}
