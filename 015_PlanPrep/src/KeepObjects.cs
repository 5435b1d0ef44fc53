using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;

namespace PlanPrep
{
    /// <summary>
    /// With only the kept objects shown, asks whether to keep it so; No shows again every object that
    /// was visible before.
    /// </summary>
    public class KeepObjects
    {
        public KeepObjects(ObjectIdCollection visibleObjectIds, ObjectIdCollection keptObjectIds, Document doc)
        {
            Editor ed = doc.Editor;
            PromptKeywordOptions options = new PromptKeywordOptions("\nKeep only the selected objects?");
            options.Keywords.Add("Yes");
            options.Keywords.Add("No");
            options.Keywords.Default = "Yes";
            PromptResult result = ed.GetKeywords(options);
            if (result.Status == PromptStatus.OK && result.StringResult == "Yes")
            {
                return;
            }
            ObjectVisibility.Show(doc, visibleObjectIds);
            ed.Regen();
        }
    }
}
