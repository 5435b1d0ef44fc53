/*
 * Shows the settings dialog that the layout commands share and turns what the user enters into the
 * static InputData. On load, each control is filled from Properties.Settings.Default. Changing the
 * unit or sprinkler type refills the spacing lists, and changing a spacing refills its coverage
 * list. The button runs SetInputData, builds a PCA once to test the chosen spacing and coverage,
 * and only then writes every value back to Settings and the attribute store. The caller then reads
 * OK. Each subclass only renames the form and its button.
 */
using NSVLibUtils;
using Autodesk.AutoCAD.DatabaseServices;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using PelnoFen;
using Unit = PelnoFen.Enums.Unit;
using StandardName = PelnoFen.Enums.StandardName;
using StandardEdition = PelnoFen.Enums.StandardEdition;
using SprinklerType = PelnoFen.Enums.SprinklerType;
using SprinklerOrientation = PelnoFen.Enums.SprinklerOrientation;

namespace Design_Assistant
{
    /// <summary>
    /// The settings of the layout commands: unit, standard and edition, sprinkler type and
    /// orientation, spacing and coverage, ceiling and soffit elevations, the blocks and their
    /// attributes (one TAG=value a line), the largest allowed shadow, the dimension style, the line
    /// weight of the walls and what the placement keeps. The button saves them in Settings, fills
    /// InputData and hides the form; Esc closes it with nothing changed.
    /// </summary>
    public class SprinklerLayoutForm : Form, IResultForm
    {
        /// <summary>
        /// Only btnInsert_Click sets this to true, and it does so after the settings are saved;
        /// closing with Esc leaves it false.
        /// </summary>
        public bool OK { get; set; }

        /// <summary>
        /// The caller supplies buttonText, so each subclass can label the single action button for
        /// its own command.
        /// </summary>
        public SprinklerLayoutForm(string buttonText)
        {
            InitializeComponent();
            // KeyPreview lets the form's KeyDown see Escape even when a child control has focus.
            KeyPreview = true;
            btnInsert.Text = buttonText;
        }

        /// <summary>
        /// Metric is the answer whenever the imperial button is not checked, including the moment
        /// before the unit is restored on load.
        /// </summary>
        private Unit SelectedUnit => rdnImperial.Checked ? Unit.Imperial : Unit.Metric;

        /// <summary>
        /// Residential is the fallback when neither of the other two type buttons is checked.
        /// </summary>
        private SprinklerType SelectedType =>
            rdnExtendedCoverage.Checked ? SprinklerType.Extended : rdnStandardSpray.Checked ? SprinklerType.Standard : SprinklerType.Residential;

        private SprinklerOrientation SelectedOrientation => rdnSideWall.Checked ? SprinklerOrientation.Sidewall : SprinklerOrientation.Pendent;

        private void SprinklerLayoutForm_Load(object sender, EventArgs e)
        {
            var settings = Properties.Settings.Default;
            edition.DataSource = FormPopulator.StandardEditions;
            edition.SelectedIndex = settings.Edition;
            lineWeight.DataSource = FormPopulator.LineWeights;
            lineWeight.SelectedItem = settings.LineWeight;

            (settings.Unit == 1 ? rdnImperial : rdnMetric).Checked = true;
            (settings.Standard == 1 ? rdnNFPA13D : settings.Standard == 2 ? rdnNFPA13R : rdnNFPA13).Checked = true;
            (settings.SprinklerType == 0 ? rdnExtendedCoverage : settings.SprinklerType == 2 ? rdnStandardSpray : rdnResidential).Checked = true;
            (settings.SprinklerOrientation == 1 ? rdnSideWall : rdnPendent).Checked = true;
            // This call refills the lists for the unit and type just restored, whichever
            // CheckedChanged handlers the radio changes above happened to fire.
            FillSpacings();
            // Each spacing is restored before its coverage, because choosing a spacing refills the
            // coverage list through its SelectedIndexChanged handler.
            pendentSpacing.SelectedItem = settings.PendentSpacing;
            pendentCoverage.SelectedItem = settings.PendentCoverage;
            sideWallSpacing.SelectedItem = settings.SidewallSpacing;
            sideWallCoverage.SelectedItem = settings.SidewallCoverage;

            txtCeilingHeight.Text = settings.CeilingHeight;
            txtSoffitHeight.Text = settings.SoffitHeight;
            // A block never chosen falls back to the temporary sprinkler blocks.
            txtPendentBlock.Text = settings.NSLPendentBLKName is null or "" or "NONE" ? "NSVPENDENTTEMPSPRINKLER" : settings.NSLPendentBLKName;
            txtSidewallBlock.Text = settings.NSLSidewallBLKName is null or "" or "NONE" ? "NSVSIDETEMPSPRINKLER" : settings.NSLSidewallBLKName;
            txtBlockScale.Text = settings.BlockScale;
            txtMaxShadow.Text = settings.MaxShadow;
            txtDimStyle.Text = settings.DimStyle;
            chkMergeHatches.Checked = settings.MergeHatches;
            chkKeepDimensions.Checked = settings.KeepDimensions;
            chkKeepObjectsHatch.Checked = settings.KeepNSVObjectsHatch;
            chkUseLineWeight.Checked = settings.UseLineWeight;
            // GetDict(false) holds the pendent attributes and GetDict(true) the sidewall ones, the
            // same flags btnInsert_Click passes to SaveToSettings; each pair becomes one TAG=value
            // line.
            txtPendentAttributes.Text = string.Join(Environment.NewLine, SaveDict.GetDict(false).Select(p => p.Key + "=" + p.Value));
            txtSidewallAttributes.Text = string.Join(Environment.NewLine, SaveDict.GetDict(true).Select(p => p.Key + "=" + p.Value));
        }

        /// <summary>
        /// The spacing lists of the chosen unit and type; a type with no list for an orientation
        /// (ESFR and CMSA have no sidewall) gets an empty one.
        /// </summary>
        private void FillSpacings()
        {
            pendentSpacing.DataSource = Lookup(() => FormPopulator.SprinklerSpacing(SprinklerOrientation.Pendent, SelectedType, SelectedUnit));
            sideWallSpacing.DataSource = Lookup(() => FormPopulator.SprinklerSpacing(SprinklerOrientation.Sidewall, SelectedType, SelectedUnit));
        }

        /// <summary>
        /// If a lookup returns null or throws, it yields an empty list, so a combination with no
        /// table shows an empty box instead of stopping the form.
        /// </summary>
        private static List<string> Lookup(Func<List<string>> list)
        {
            try { return list() ?? new List<string>(); }
            catch (Exception) { return new List<string>(); }
        }

        private void Unit_CheckedChanged(object sender, EventArgs e)
        {
            // Both elevation boxes share this unit label; the shadow is labelled in square units
            // of the same system.
            lblUnit1.Text = lblUnit2.Text = rdnMetric.Checked ? "mm" : "ft";
            lblShadowUnit.Text = rdnMetric.Checked ? "m²" : "ft²";
            FillSpacings();
        }

        private void SprinklerType_CheckedChanged(object sender, EventArgs e) => FillSpacings();

        private void pendentSpacing_SelectedIndexChanged(object sender, EventArgs e) =>
            pendentCoverage.DataSource = Lookup(() => FormPopulator.SprinklerCoverage(SprinklerOrientation.Pendent, SelectedType, SelectedUnit, pendentSpacing.SelectedItem as string));

        private void sideWallSpacing_SelectedIndexChanged(object sender, EventArgs e) =>
            sideWallCoverage.DataSource = Lookup(() => FormPopulator.SprinklerCoverage(SprinklerOrientation.Sidewall, SelectedType, SelectedUnit, sideWallSpacing.SelectedItem as string));

        /// <summary>NFPA 13R and 13D allow only the residential type.</summary>
        private void Standard_CheckedChanged(object sender, EventArgs e)
        {
            // This handler runs for the button being unchecked as well as the one being checked.
            // Forcing residential raises SprinklerType_CheckedChanged, which refills the spacings.
            bool nfpa13 = rdnNFPA13.Checked;
            if (!nfpa13) rdnResidential.Checked = true;
            rdnStandardSpray.Enabled = nfpa13;
            rdnExtendedCoverage.Enabled = nfpa13;
        }

        /// <summary>
        /// Only the first '=' splits a line, so "NOTE=A=B" gives NOTE → "A=B". Lines with no '=' or
        /// an empty tag are dropped, and for a repeated tag the last line wins: "SIZE=1\nSIZE=2"
        /// gives SIZE → "2".
        /// </summary>
        private static Dictionary<string, string> ParseAttributes(string text) =>
            text.Split(new[] { '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries).Select(l => l.Split(new[] { '=' }, 2))
                .Where(p => p.Length == 2 && p[0].Trim() != "").GroupBy(p => p[0].Trim()).ToDictionary(g => g.Key, g => g.Last()[1].Trim());

        /// <summary>
        /// The block must be found by BlockDefs, or an exception names it. The intermediate block
        /// comes from LocalUtils under the same name.
        /// </summary>
        private static SprinklerBlock GetBlock(string name)
        {
            if (!BlockDefs.TryGetBlock(name, out ObjectId ordinary))
                throw new Exception($"Block \"{name}\" is neither in the drawing nor in the block libraries");
            return new SprinklerBlock(ordinary, LocalUtils.GetIntermidiateBlock(name));
        }

        /// <summary>
        /// This writes straight into the shared InputData, so an exception part-way leaves the
        /// fields before it already changed. Bad edition text, non-numeric boxes or a missing block
        /// all throw here.
        /// </summary>
        public void SetInputData()
        {
            InputData.Unit = SelectedUnit;
            InputData.StandardName = rdnNFPA13D.Checked ? StandardName.NFPA13D : rdnNFPA13R.Checked ? StandardName.NFPA13R : StandardName.NFPA13;
            // The selected edition text is prefixed with "Year" and parsed as a StandardEdition
            // member, so an item X must match the member YearX.
            if (!Enum.TryParse("Year" + edition.SelectedItem, out StandardEdition standardEdition))
                throw new Exception("EDITION Not supported");
            InputData.StandardEdition = standardEdition;
            InputData.SprinklerType = SelectedType;
            InputData.SprinklerOrientation = SelectedOrientation;
            InputData.PendentSpacing = pendentSpacing.SelectedItem as string ?? "";
            InputData.PendentCoverage = pendentCoverage.SelectedItem as string ?? "";
            InputData.SidewallSpacing = sideWallSpacing.SelectedItem as string ?? "";
            InputData.SidewallCoverage = sideWallCoverage.SelectedItem as string ?? "";

            // The soffit height is the soffit's depth below the ceiling; imperial heights go on in
            // inches.
            double inches = InputData.Unit == Unit.Imperial ? 12 : 1;
            // For example, if ConvertToFeet gives 10 for the ceiling and 8 for the soffit in
            // imperial, CeilingHeight becomes 120 and SoffitHeight (10 − 8) × 12 = 24.
            double ceiling = CeilingPocketForm.ConvertToFeet(txtCeilingHeight.Text);
            double soffit = CeilingPocketForm.ConvertToFeet(txtSoffitHeight.Text);
            InputData.CeilingHeight = Math.Round(ceiling * inches, 2);
            InputData.SoffitHeight = Math.Round((ceiling - soffit) * inches, 2);
            InputData.DeflectorToCeiling = InputData.CeilingHeight;

            InputData.PendentBlock = GetBlock(txtPendentBlock.Text.Trim());
            InputData.SidewallBlock = GetBlock(txtSidewallBlock.Text.Trim());
            // double.Parse throws on text that is not a number, and the caller shows that as a
            // message. For the shadow below, 2 typed in imperial becomes 288, and 0.5 in metric
            // becomes 500000.
            InputData.BlockScale = double.Parse(txtBlockScale.Text);
            // The shadow limit is typed in m² or ft² and compared with areas in mm² or in².
            InputData.MaxShadow = double.Parse(txtMaxShadow.Text) * (InputData.Unit == Unit.Imperial ? 144 : 1e6);
            InputData.DimStyle = txtDimStyle.Text.Trim();
            InputData.MergeHatches = chkMergeHatches.Checked;
            InputData.KeepDimensions = chkKeepDimensions.Checked;
            InputData.KeepNSVObjectsHatch = chkKeepObjectsHatch.Checked;
            InputData.UseLineWeight = chkUseLineWeight.Checked;
            // LineWeight030 is used when no weight is selected; a name that is not a LineWeight
            // member makes Enum.Parse throw.
            InputData.LineWeight = (LineWeight)Enum.Parse(typeof(LineWeight), lineWeight.SelectedItem as string ?? nameof(LineWeight.LineWeight030));
            InputData.pendentAttributes = ParseAttributes(txtPendentAttributes.Text);
            InputData.sidewallAttributes = ParseAttributes(txtSidewallAttributes.Text);
            // InputData must be filled completely before this call, because SetStandardData reads
            // from it.
            SetStandardData.FromInputData();
        }

        /// <summary>
        /// Nothing is saved and the form stays open when a required box is empty or when
        /// SetInputData or the PCA throws. Settings change only after both succeed.
        /// </summary>
        private void btnInsert_Click(object sender, EventArgs e)
        {
            // Only empty text is caught here; text of spaces passes and fails later in parsing.
            if (string.IsNullOrEmpty(txtCeilingHeight.Text) || string.IsNullOrEmpty(txtSoffitHeight.Text) ||
                string.IsNullOrEmpty(txtBlockScale.Text) || string.IsNullOrEmpty(txtMaxShadow.Text))
            {
                MessageBox.Show("Please fill required fields");
                return;
            }
            try
            {
                SetInputData();
                // The PCA is built once here, so a spacing or coverage its tables lack is reported
                // now rather than in the middle of the placement.
                new PotentialCoverageArea.PCA(InputData.Unit, InputData.SprinklerType, InputData.SprinklerOrientation, InputData.PendentSpacing, InputData.SidewallSpacing, InputData.PendentCoverage, InputData.SidewallCoverage);
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
                return;
            }

            var settings = Properties.Settings.Default;
            settings.Edition = edition.SelectedIndex;
            // The numbers written here match how SprinklerLayoutForm_Load reads them back: unit 1
            // is imperial, standard 1 is 13D and 2 is 13R, and type 0 is extended and 2 is
            // standard spray.
            settings.Unit = rdnMetric.Checked ? 0 : 1;
            settings.Standard = rdnNFPA13.Checked ? 0 : rdnNFPA13D.Checked ? 1 : 2;
            settings.SprinklerType = rdnExtendedCoverage.Checked ? 0 : rdnResidential.Checked ? 1 : 2;
            settings.SprinklerOrientation = rdnSideWall.Checked ? 1 : 0;
            settings.PendentSpacing = InputData.PendentSpacing;
            settings.PendentCoverage = InputData.PendentCoverage;
            settings.SidewallSpacing = InputData.SidewallSpacing;
            settings.SidewallCoverage = InputData.SidewallCoverage;
            settings.CeilingHeight = txtCeilingHeight.Text;
            settings.SoffitHeight = txtSoffitHeight.Text;
            // The trimmed names are stored, so the next load shows the blocks that GetBlock just
            // accepted.
            settings.NSLPendentBLKName = txtPendentBlock.Text.Trim();
            settings.NSLSidewallBLKName = txtSidewallBlock.Text.Trim();
            settings.BlockScale = txtBlockScale.Text;
            settings.MaxShadow = txtMaxShadow.Text;
            settings.DimStyle = InputData.DimStyle;
            settings.MergeHatches = InputData.MergeHatches;
            settings.KeepDimensions = InputData.KeepDimensions;
            settings.KeepNSVObjectsHatch = InputData.KeepNSVObjectsHatch;
            settings.UseLineWeight = InputData.UseLineWeight;
            settings.LineWeight = InputData.LineWeight.ToString();
            settings.Save();
            SaveDict.SaveToSettings(InputData.pendentAttributes, false);
            SaveDict.SaveToSettings(InputData.sidewallAttributes, true);

            OK = true;
            // Hide keeps the form alive, so the caller can still read OK after ShowDialog returns.
            Hide();
        }

        /// <summary>
        /// This closes without touching Settings or OK.
        /// </summary>
        private void SprinklerLayoutForm_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
                Close();
        }

        /// <summary>
        /// The explicit interface member lets callers holding an IResultForm open the dialog
        /// modally through Form.ShowDialog.
        /// </summary>
        DialogResult IResultForm.ShowDialog() => base.ShowDialog();

        #region InitializeComponent()
        /// <summary>
        /// These fields are created and placed only by InitializeComponent; the handlers read them,
        /// so that method runs first in the constructor.
        /// </summary>
        private RadioButton rdnMetric, rdnImperial, rdnNFPA13, rdnNFPA13R, rdnNFPA13D, rdnResidential, rdnStandardSpray, rdnExtendedCoverage, rdnPendent, rdnSideWall;
        private ComboBox edition, pendentSpacing, pendentCoverage, sideWallSpacing, sideWallCoverage, lineWeight;
        private TextBox txtCeilingHeight, txtSoffitHeight, txtPendentBlock, txtSidewallBlock, txtBlockScale, txtMaxShadow, txtDimStyle, txtPendentAttributes, txtSidewallAttributes;
        private CheckBox chkMergeHatches, chkKeepDimensions, chkKeepObjectsHatch, chkUseLineWeight;
        private Label lblUnit1, lblUnit2, lblShadowUnit;
        private Button btnInsert;

        /// <summary>
        /// The controls are laid out row by row: y is the current row's top and grows by 28 per
        /// row, or 56 after a multiline box, and the final y sizes the client area. Each radio
        /// group sits in its own panel, because WinForms makes radio buttons exclusive only within
        /// one container. Event handlers are attached after every control exists, because they read
        /// other controls.
        /// </summary>
        private void InitializeComponent()
        {
            int y = 10;
            Label Caption(string text, int x) { var l = new Label { Text = text, Location = new Point(x, y + 3), AutoSize = true }; Controls.Add(l); return l; }
            T Put<T>(T control, string name, int x, int width, string text = null) where T : Control
            {
                control.Name = name;
                control.Location = new Point(x, y);
                control.Width = width;
                if (text != null) control.Text = text;
                Controls.Add(control);
                return control;
            }
            RadioButton Radio(string name, string text, int x, Panel group)
            {
                var r = new RadioButton { Name = name, Text = text, Location = new Point(x, 0), AutoSize = true };
                group.Controls.Add(r);
                return r;
            }
            Panel Group(string caption)
            {
                Caption(caption, 10);
                var p = Put(new Panel { Height = 24 }, "grp" + caption.Replace(" ", ""), 130, 380);
                y += 28;
                return p;
            }
            ComboBox Combo(string name, int x, int width) => Put(new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList }, name, x, width);

            SuspendLayout();
            var unit = Group("Unit");
            rdnMetric = Radio("rdnMetric", "Metric", 0, unit);
            rdnImperial = Radio("rdnImperial", "Imperial", 120, unit);
            var standard = Group("Standard");
            rdnNFPA13 = Radio("rdnNFPA13", "NFPA 13", 0, standard);
            rdnNFPA13R = Radio("rdnNFPA13R", "NFPA 13R", 120, standard);
            rdnNFPA13D = Radio("rdnNFPA13D", "NFPA 13D", 240, standard);
            Caption("Edition", 10);
            edition = Combo("edition", 130, 100);
            y += 28;
            var type = Group("Sprinkler Type");
            rdnResidential = Radio("rdnResidential", "Residential", 0, type);
            rdnStandardSpray = Radio("rdnStandardSpray", "Standard Spray", 120, type);
            rdnExtendedCoverage = Radio("rdnExtendedCoverage", "Extended Coverage", 240, type);
            var orientation = Group("Orientation");
            rdnPendent = Radio("rdnPendent", "Pendent", 0, orientation);
            rdnSideWall = Radio("rdnSideWall", "Sidewall", 120, orientation);
            Caption("Pendent spacing", 10);
            pendentSpacing = Combo("pendentSpacing", 130, 100);
            Caption("coverage", 250);
            pendentCoverage = Combo("pendentCoverage", 320, 100);
            y += 28;
            Caption("Sidewall spacing", 10);
            sideWallSpacing = Combo("sideWallSpacing", 130, 100);
            Caption("coverage", 250);
            sideWallCoverage = Combo("sideWallCoverage", 320, 100);
            y += 28;
            Caption("Ceiling Elv. from floor", 10);
            txtCeilingHeight = Put(new TextBox(), "txtCeilingHeight", 130, 80);
            lblUnit1 = Caption("mm", 215);
            y += 28;
            Caption("Soffit Elv. from floor", 10);
            txtSoffitHeight = Put(new TextBox(), "txtSoffitHeight", 130, 80);
            lblUnit2 = Caption("mm", 215);
            y += 28;
            Caption("Pendent block", 10);
            txtPendentBlock = Put(new TextBox(), "txtPendentBlock", 130, 200);
            y += 28;
            Caption("Sidewall block", 10);
            txtSidewallBlock = Put(new TextBox(), "txtSidewallBlock", 130, 200);
            y += 28;
            Caption("Block scale", 10);
            txtBlockScale = Put(new TextBox(), "txtBlockScale", 130, 80);
            Caption("Max shadow", 250);
            txtMaxShadow = Put(new TextBox(), "txtMaxShadow", 330, 60);
            lblShadowUnit = Caption("m²", 395);
            y += 28;
            Caption("Dimension style", 10);
            txtDimStyle = Put(new TextBox(), "txtDimStyle", 130, 200);
            y += 28;
            chkUseLineWeight = Put(new CheckBox { AutoSize = true }, "chkUseLineWeight", 10, 110, "Wall line weight");
            lineWeight = Combo("lineWeight", 130, 140);
            y += 28;
            chkMergeHatches = Put(new CheckBox { AutoSize = true }, "chkMergeHatches", 10, 120, "Merge hatches");
            chkKeepDimensions = Put(new CheckBox { AutoSize = true }, "chkKeepDimensions", 140, 130, "Keep dimensions");
            chkKeepObjectsHatch = Put(new CheckBox { AutoSize = true }, "chkKeepObjectsHatch", 280, 160, "Keep object hatches");
            y += 28;
            Caption("Pendent attributes", 10);
            txtPendentAttributes = Put(new TextBox { Multiline = true, Height = 50 }, "txtPendentAttributes", 130, 380);
            y += 56;
            Caption("Sidewall attributes", 10);
            txtSidewallAttributes = Put(new TextBox { Multiline = true, Height = 50 }, "txtSidewallAttributes", 130, 380);
            y += 56;
            btnInsert = Put(new Button { Height = 29 }, "btnInsert", 10, 500);
            btnInsert.Click += btnInsert_Click;

            rdnMetric.CheckedChanged += Unit_CheckedChanged;
            rdnImperial.CheckedChanged += Unit_CheckedChanged;
            rdnNFPA13.CheckedChanged += Standard_CheckedChanged;
            rdnNFPA13R.CheckedChanged += Standard_CheckedChanged;
            rdnNFPA13D.CheckedChanged += Standard_CheckedChanged;
            rdnResidential.CheckedChanged += SprinklerType_CheckedChanged;
            rdnStandardSpray.CheckedChanged += SprinklerType_CheckedChanged;
            rdnExtendedCoverage.CheckedChanged += SprinklerType_CheckedChanged;
            pendentSpacing.SelectedIndexChanged += pendentSpacing_SelectedIndexChanged;
            sideWallSpacing.SelectedIndexChanged += sideWallSpacing_SelectedIndexChanged;

            ClientSize = new Size(520, y + 40);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            MaximizeBox = false;
            Name = "SprinklerLayoutForm";
            Text = "Sprinkler Layout";
            StartPosition = FormStartPosition.CenterScreen;
            Load += SprinklerLayoutForm_Load;
            KeyDown += SprinklerLayoutForm_KeyDown;
            ResumeLayout(false);
            PerformLayout();
        }
        #endregion
    }

    /// <summary>The settings of NPC (create PCA), which also sets the walls' line weight and the dimension style.</summary>
    public class CreatePCAForm : SprinklerLayoutForm
    {
        /// <summary>
        /// Each subclass sets Name and Text after the base constructor has run, replacing the
        /// "SprinklerLayoutForm" and "Sprinkler Layout" that InitializeComponent wrote.
        /// </summary>
        public CreatePCAForm() : base("Create PCA") { Name = "CreatePCAForm"; Text = "Create PCA"; }
    }

    /// <summary>The settings of NSIT (sprinklers in tiles).</summary>
    public class SprinklerInTileForm : SprinklerLayoutForm
    {
        public SprinklerInTileForm() : base("Insert Sprinkler") { Name = "SprinklerInTileForm"; Text = "Sprinkler In Tile"; }
    }

    /// <summary>The settings of CheckNSL (checking a placed layout).</summary>
    public class CheckNSLForm : SprinklerLayoutForm
    {
        /// <summary>
        /// This form and ShadowRuleForm pass the button caption on from their caller instead of
        /// fixing it.
        /// </summary>
        public CheckNSLForm(string buttonText) : base(buttonText) { Name = "CheckNSLForm"; Text = "Check NSL"; }
    }

    /// <summary>The settings of NSHR (the shadow rule of one sprinkler).</summary>
    public class ShadowRuleForm : SprinklerLayoutForm
    {
        public ShadowRuleForm(string buttonText) : base(buttonText) { Name = "ShadowRuleForm"; Text = "Shadow Rule"; }
    }
}
