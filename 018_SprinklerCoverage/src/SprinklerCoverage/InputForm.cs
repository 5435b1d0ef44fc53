/*
 * Shows the NAC settings dialog. It loads the saved Settings into its controls, and unit or type
 * changes refill the spacing list through FillSpacing, which in turn refills coverage. OK requires
 * a spacing. It then saves every choice to Settings, stores enums as ints, copies the same values
 * into the static InputData, sets Ok and closes. Callers read Ok, since OK sets no DialogResult.
 */
using System.Drawing;
using System.Windows.Forms;
using Autodesk.AutoCAD.DatabaseServices;
using PelnoFen;
using PelnoFen.Enums;
using Settings = SprinklerCoverage.Properties.Settings;

namespace SprinklerCoverage;

/// <summary>
/// The NAC dialog: the pendent sprinklers' unit, type, spacing and coverage, the wall line weight, and
/// which results to show. It starts from the saved settings; OK saves them and fills InputData.
/// </summary>
public class InputForm : Form
{
    /// <summary>
    /// Display order; the saved int is matched by parsing each name to the enum, not by list
    /// position.
    /// </summary>
    private static readonly string[] SprinklerTypes = ["Standard", "Residential", "Extended", "ESFR", "CMSA"];

    private RadioButton rbMetric, rbImperial;
    private ComboBox cbSprinklerType, cbSpacing, cbCoverage, cbLineWeight;
    private CheckBox chkUseLineWeight, chkShowShare, chkShowBoundingBox, chkShowSxL, chkMergeHatches;
    private Button btnOk, btnCancel;

    /// <summary>True once the user has pressed OK with a spacing chosen.</summary>
    public bool Ok { get; private set; }

    public InputForm()
    {
        InitializeComponent();
        var settings = Settings.Default;
        (settings.Unit == (int)Unit.imperial ? rbImperial : rbMetric).Checked = true;
        // An unmatched saved value gives -1, and Math.Max turns it into 0, the first type.
        cbSprinklerType.SelectedIndex = Math.Max(0, Array.FindIndex(SprinklerTypes, t => (int)Enum.Parse(typeof(SprinklerType), t) == settings.SprinklerType));
        SelectItem(cbSpacing, settings.Spacing);
        // This follows the spacing selection, because that selection refills the coverage list and
        // resets it to the first item.
        SelectItem(cbCoverage, settings.Coverage);
        // An unmatched saved line weight falls back to the first entry.
        cbLineWeight.SelectedIndex = Math.Max(0, FormPopulator.LineWeights.FindIndex(w => (int)Enum.Parse(typeof(LineWeight), w) == settings.LineWeight));
        chkUseLineWeight.Checked = settings.UseLineWeight;
        chkShowShare.Checked = settings.ShowActualHatch;
        chkShowBoundingBox.Checked = settings.ShowBoundingBox;
        chkShowSxL.Checked = settings.ShowSxL;
        chkMergeHatches.Checked = settings.MergeHatches;
    }

    private void InitializeComponent()
    {
        rbMetric = new RadioButton { Name = "rbMetric", Text = "Metric (mm)", AutoSize = true };
        rbImperial = new RadioButton { Name = "rbImperial", Text = "Imperial (in)", AutoSize = true };
        cbSprinklerType = new ComboBox { Name = "cbSprinklerType", DropDownStyle = ComboBoxStyle.DropDownList, Width = 160 };
        cbSpacing = new ComboBox { Name = "cbSpacing", DropDownStyle = ComboBoxStyle.DropDownList, Width = 160 };
        cbCoverage = new ComboBox { Name = "cbCoverage", DropDownStyle = ComboBoxStyle.DropDownList, Width = 160 };
        cbLineWeight = new ComboBox { Name = "cbLineWeight", DropDownStyle = ComboBoxStyle.DropDownList, Width = 160 };
        chkUseLineWeight = new CheckBox { Name = "chkUseLineWeight", Text = "Use line weight on walls", AutoSize = true };
        chkShowShare = new CheckBox { Name = "chkShowShare", Text = "Show sprinkler share", AutoSize = true };
        chkShowBoundingBox = new CheckBox { Name = "chkShowBoundingBox", Text = "Show bounding box", AutoSize = true };
        chkShowSxL = new CheckBox { Name = "chkShowSxL", Text = "Show S x L", AutoSize = true };
        chkMergeHatches = new CheckBox { Name = "chkMergeHatches", Text = "Merge hatches", AutoSize = true };
        btnOk = new Button { Name = "btnOk", Text = "OK" };
        btnCancel = new Button { Name = "btnCancel", Text = "Cancel", DialogResult = DialogResult.Cancel };
        cbSprinklerType.Items.AddRange(SprinklerTypes);
        cbLineWeight.Items.AddRange(FormPopulator.LineWeights.ToArray());

        var table = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, AutoSize = true, Padding = new Padding(8) };
        void Row(string label, Control a, Control b = null)
        {
            if (label != null) table.Controls.Add(new Label { Text = label, AutoSize = true, Anchor = AnchorStyles.Left });
            table.Controls.Add(a);
            if (b != null) table.Controls.Add(b);
        }
        Row(null, rbMetric, rbImperial);
        Row("Sprinkler type", cbSprinklerType);
        Row("Spacing", cbSpacing);
        Row("Coverage", cbCoverage);
        Row("Line weight", cbLineWeight);
        Row(null, chkUseLineWeight, chkShowShare);
        Row(null, chkShowBoundingBox, chkShowSxL);
        Row(null, chkMergeHatches, new Label());
        Row(null, btnOk, btnCancel);

        Name = "InputForm";
        Text = "Actual Coverage Area";
        ClientSize = new Size(360, 300);
        StartPosition = FormStartPosition.CenterScreen;
        AcceptButton = btnOk;
        CancelButton = btnCancel;
        Controls.Add(table);
        rbMetric.CheckedChanged += (_, _) => FillSpacing();
        cbSprinklerType.SelectedIndexChanged += (_, _) => FillSpacing();
        cbSpacing.SelectedIndexChanged += (_, _) => FillCoverage();
        btnOk.Click += btnOk_Click;
    }

    private Unit Unit => rbImperial.Checked ? Unit.imperial : Unit.metric;
    /// <summary>
    /// A null selection falls back to the first type.
    /// </summary>
    private SprinklerType SprinklerType => (SprinklerType)Enum.Parse(typeof(SprinklerType), (string)cbSprinklerType.SelectedItem ?? SprinklerTypes[0]);

    /// <summary>The pendent spacings of the chosen type in the chosen unit.</summary>
    private void FillSpacing()
    {
        cbSpacing.Items.Clear();
        cbSpacing.Items.AddRange(FormPopulator.SprinklerSpacing(SprinklerOrientation.Pendent, SprinklerType, Unit).ToArray());
        if (cbSpacing.Items.Count > 0) cbSpacing.SelectedIndex = 0;
        // Called directly so the coverage list also refreshes when no spacings exist and no
        // selection changes.
        FillCoverage();
    }

    /// <summary>The coverages of the chosen spacing; none for the types whose spacing is the whole area.</summary>
    private void FillCoverage()
    {
        cbCoverage.Items.Clear();
        if (cbSpacing.SelectedItem is string spacing)
            cbCoverage.Items.AddRange(FormPopulator.SprinklerCoverage(SprinklerOrientation.Pendent, SprinklerType, Unit, spacing).ToArray());
        if (cbCoverage.Items.Count > 0) cbCoverage.SelectedIndex = 0;
    }

    private static void SelectItem(ComboBox combo, string item)
    {
        // A saved value not in the list gives -1 and leaves the current selection.
        int i = combo.Items.IndexOf(item);
        if (i >= 0) combo.SelectedIndex = i;
    }

    private void btnOk_Click(object sender, EventArgs e)
    {
        if (cbSpacing.SelectedItem is not string spacing)
        {
            MessageBox.Show("Choose the sprinklers' spacing.", Text);
            return;
        }
        var lineWeight = (LineWeight)Enum.Parse(typeof(LineWeight), (string)cbLineWeight.SelectedItem);
        var settings = Settings.Default;
        settings.Unit = (int)Unit;
        settings.SprinklerType = (int)SprinklerType;
        settings.Spacing = spacing;
        // No coverage is saved as an empty string.
        settings.Coverage = cbCoverage.SelectedItem as string ?? "";
        settings.LineWeight = (int)lineWeight;
        settings.UseLineWeight = chkUseLineWeight.Checked;
        settings.ShowActualHatch = chkShowShare.Checked;
        settings.ShowBoundingBox = chkShowBoundingBox.Checked;
        settings.ShowSxL = chkShowSxL.Checked;
        settings.MergeHatches = chkMergeHatches.Checked;
        // Persists the user-scoped settings for the next session.
        settings.Save();

        // These statics are shared state that the command reads after the dialog closes.
        InputData.Unit = Unit;
        InputData.SprinklerType = SprinklerType;
        InputData.PendentSpacing = settings.Spacing;
        InputData.PendentCoverage = settings.Coverage;
        InputData.LineWeight = lineWeight;
        InputData.UseLineWeight = settings.UseLineWeight;
        InputData.ShowActulaSprinklerShare = settings.ShowActualHatch;
        InputData.ShowBoundingBox = settings.ShowBoundingBox;
        InputData.ShowSxL = settings.ShowSxL;
        InputData.MergeHatches = settings.MergeHatches;
        // Set only here, so closing by Cancel or the window leaves it false.
        Ok = true;
        Close();
    }
}
