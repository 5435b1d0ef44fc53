/*
 * Collects the sprinkler criteria in a modal form. A unit or type change writes both into the
 * shared Sprinkler straight away, so they stay changed even if the form is cancelled. Each change
 * rebuilds the spacing-to-coverages map and refills the spacing list. A spacing change refills the
 * coverage list. OK copies the spacing and coverage into the Sprinkler and closes with
 * DialogResult.OK.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using PelnoFen.Enums;

namespace sprinklerArrange
{
    /// <summary>
    /// The sprinkler config form: unit, sprinkler type, then the spacing and coverage dropdowns that
    /// SpacingAndCoverageReference fills for them. OK writes the choices into the sprinkler.
    /// </summary>
    public class SprinklerConfigForm : Form
    {
        private readonly Sprinkler sprinkler;
        private Dictionary<string, List<string>> spacingAndCoverage = new Dictionary<string, List<string>>();

        public SprinklerConfigForm(Sprinkler sprinkler)
        {
            this.sprinkler = sprinkler;
            InitializeComponent();
            // Setting the unit fires Criteria_Changed while the type is still unselected, so it
            // returns early. Setting the type fires it again, and that call fills the spacings.
            unitComboBox.SelectedIndex = 0;
            typeComboBox.SelectedIndex = 0;
        }

        /// <summary>Refills the spacing dropdown for the unit and type chosen.</summary>
        private void Criteria_Changed(object sender, EventArgs e)
        {
            if (unitComboBox.SelectedItem == null || typeComboBox.SelectedItem == null) return;
            // Combo text must match an enum name exactly or Enum.Parse throws.
            sprinkler.Unit = (Unit)Enum.Parse(typeof(Unit), unitComboBox.Text);
            sprinkler.sprinklerType = (SprinklerType)Enum.Parse(typeof(SprinklerType), typeComboBox.Text);
            spacingAndCoverage = new SpacingAndCoverageReference(sprinkler).SpacingAndCoverageDictionary;
            spacingComboBox.Items.Clear();
            spacingComboBox.Items.AddRange(spacingAndCoverage.Keys.ToArray());
            // An empty list leaves no index to set and so fires no event; the direct call still
            // clears and disables the coverage list.
            if (spacingComboBox.Items.Count > 0) spacingComboBox.SelectedIndex = 0;
            else spacingComboBox_SelectedIndexChanged(sender, e);
        }

        /// <summary>Refills the coverage dropdown; a spacing without coverages ("A x B") leaves it empty.</summary>
        private void spacingComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            coverageComboBox.Items.Clear();
            if (spacingComboBox.SelectedItem is string spacing) coverageComboBox.Items.AddRange(spacingAndCoverage[spacing].ToArray());
            coverageComboBox.Enabled = coverageComboBox.Items.Count > 0;
            if (coverageComboBox.Enabled) coverageComboBox.SelectedIndex = 0;
        }

        private void okButton_Click(object sender, EventArgs e)
        {
            // With no spacing chosen, OK does nothing and the form stays open.
            if (spacingComboBox.SelectedItem == null) return;
            sprinkler.Spacing = spacingComboBox.Text;
            // A disabled coverage list stores null.
            sprinkler.Coverage = coverageComboBox.Enabled ? coverageComboBox.Text : null;
            // Setting DialogResult on a modal form closes it.
            DialogResult = DialogResult.OK;
        }

        private ComboBox unitComboBox, typeComboBox, spacingComboBox, coverageComboBox;
        private Button okButton, cancelButton;

        private void InitializeComponent()
        {
            unitComboBox = new ComboBox { Name = "unitComboBox", DropDownStyle = ComboBoxStyle.DropDownList, Location = new System.Drawing.Point(120, 12), Width = 150 };
            unitComboBox.Items.AddRange(new object[] { "Meters", "Feet" });
            typeComboBox = new ComboBox { Name = "typeComboBox", DropDownStyle = ComboBoxStyle.DropDownList, Location = new System.Drawing.Point(120, 42), Width = 150 };
            typeComboBox.Items.AddRange(new object[] { "Standard", "Extended", "Residential", "ESFR", "CMSA" });
            spacingComboBox = new ComboBox { Name = "spacingComboBox", DropDownStyle = ComboBoxStyle.DropDownList, Location = new System.Drawing.Point(120, 72), Width = 150 };
            coverageComboBox = new ComboBox { Name = "coverageComboBox", DropDownStyle = ComboBoxStyle.DropDownList, Location = new System.Drawing.Point(120, 102), Width = 150 };
            okButton = new Button { Name = "okButton", Text = "OK", Location = new System.Drawing.Point(114, 140), BackgroundImage = Properties.Resources.button };
            cancelButton = new Button { Name = "cancelButton", Text = "Cancel", Location = new System.Drawing.Point(195, 140), DialogResult = DialogResult.Cancel };
            unitComboBox.SelectedIndexChanged += Criteria_Changed;
            typeComboBox.SelectedIndexChanged += Criteria_Changed;
            spacingComboBox.SelectedIndexChanged += spacingComboBox_SelectedIndexChanged;
            okButton.Click += okButton_Click;
            string[] labels = { "Unit", "Sprinkler type", "Spacing", "Coverage" };
            for (int i = 0; i < labels.Length; i++)
            {
                Controls.Add(new Label { Text = labels[i], Location = new System.Drawing.Point(12, 15 + 30 * i), AutoSize = true, BackColor = System.Drawing.Color.Transparent });
            }
            Controls.AddRange(new Control[] { unitComboBox, typeComboBox, spacingComboBox, coverageComboBox, okButton, cancelButton });
            Name = "SprinklerConfigForm";
            Text = "Sprinkler Layout Guide";
            BackgroundImage = Properties.Resources.Background;
            ClientSize = new System.Drawing.Size(290, 180);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterScreen;
            AcceptButton = okButton;
            CancelButton = cancelButton;
        }
    }
}
