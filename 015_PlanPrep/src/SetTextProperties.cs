/*
 * Gathers the text style, layer and height for the ceiling codes. Unless firstTime is set, a
 * Yes/No question defaulting to No comes first, and only Yes builds the form. The form lists every
 * text style and layer of the drawing, preselects the current ones and a height based on the unit,
 * and blocks until it is closed. OK validates the input and fills TextProperties. Callers check
 * Cancel first, then ChangeText to know whether TextProperties holds new values.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Windows.Forms;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.EditorInput;
using GeneralEngineering;
using PelnoFen.Enums;

namespace PlanPrep
{
    /// <summary>
    /// The text style, layer and height of the ceiling codes. The first time the form is shown; later the
    /// user is asked first whether to change them, and ChangeText tells whether new ones were chosen.
    /// Cancel is set when the question or the form is cancelled.
    /// </summary>
    public partial class SetTextProperties : Form
    {
        public bool Cancel;
        public bool ChangeText;
        public TextProperties TextProperties = new TextProperties { TextStyleNameList = new List<string>(), LayerNameList = new List<string>() };
        /// <summary>
        /// Maps each style name to its record id, so OK can pass on the id of the chosen name.
        /// </summary>
        private readonly Dictionary<string, ObjectId> _styleIds = new Dictionary<string, ObjectId>();

        public SetTextProperties(Document doc, bool firstTime, Unit unit)
        {
            if (!firstTime)
            {
                PromptKeywordOptions options = new PromptKeywordOptions("\nChange text properties?");
                options.Keywords.Add("Yes");
                options.Keywords.Add("No");
                options.Keywords.Default = "No";
                PromptResult result = doc.Editor.GetKeywords(options);
                if (result.Status != PromptStatus.OK)
                {
                    Cancel = true;
                    return;
                }
                if (result.StringResult == "No")
                {
                    // No returns with Cancel and ChangeText both false, and TextProperties is left
                    // without a style, layer or height.
                    return;
                }
            }
            InitializeComponent();
            using (Transaction tr = doc.TransactionManager.StartTransaction())
            {
                foreach (ObjectId id in (TextStyleTable)tr.GetObject(doc.Database.TextStyleTableId, OpenMode.ForRead))
                {
                    string name = ((TextStyleTableRecord)tr.GetObject(id, OpenMode.ForRead)).Name;
                    _styleIds[name] = id;
                    TextProperties.TextStyleNameList.Add(name);
                }
                foreach (ObjectId id in (LayerTable)tr.GetObject(doc.Database.LayerTableId, OpenMode.ForRead))
                {
                    TextProperties.LayerNameList.Add(((LayerTableRecord)tr.GetObject(id, OpenMode.ForRead)).Name);
                }
                cBoxStyle.Items.AddRange(TextProperties.TextStyleNameList.ToArray());
                cBoxLayer.Items.AddRange(TextProperties.LayerNameList.ToArray());
                // The current text style and layer are preselected, so OK works without touching
                // the boxes.
                cBoxStyle.SelectedItem = ((TextStyleTableRecord)tr.GetObject(doc.Database.Textstyle, OpenMode.ForRead)).Name;
                cBoxLayer.SelectedItem = ((LayerTableRecord)tr.GetObject(doc.Database.Clayer, OpenMode.ForRead)).Name;
                tr.Commit();
            }
            // A default height of 200 mm, or 8 in for an imperial drawing.
            textHeight.Text = unit == Unit.Imperial ? "8" : "200";
            // Only buttOK sets DialogResult to OK, which also closes the modal form; closing with
            // the close box gives Cancel.
            Cancel = ShowDialog() != DialogResult.OK;
        }

        private void buttOK_Click(object sender, EventArgs e)
        {
            // The height is parsed with the invariant culture, so 2.5 is accepted and 2,5 is
            // rejected; a height of 0 or below is rejected too.
            if (!double.TryParse(textHeight.Text, NumberStyles.Float, CultureInfo.InvariantCulture, out double height) || height <= 0 || cBoxStyle.SelectedItem == null || cBoxLayer.SelectedItem == null)
            {
                MessageBox.Show("Choose a text style, a layer and a text height above 0", "Text Properties", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                return;
            }
            TextProperties.TextStyle = cBoxStyle.SelectedItem.ToString();
            // The name is always a key here, because both the box and _styleIds were filled from
            // the same style table.
            TextProperties.TextStyleId = _styleIds[TextProperties.TextStyle];
            TextProperties.LayerName = cBoxLayer.SelectedItem.ToString();
            TextProperties.TextHeight = height;
            ChangeText = true;
            DialogResult = DialogResult.OK;
        }
    }
}
