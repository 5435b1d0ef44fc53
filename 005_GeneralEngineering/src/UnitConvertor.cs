/*
 * Converts between a metric value and its imperial value in a small form. Each text box's
 * TextChanged event runs the handler for its side, which writes the result into the opposite box
 * or boxes through convertUnit.Convert, passing 1 for metric to imperial and 2 for the reverse.
 * The shared converting flag stops those writes from re-entering a handler and converting back.
 * Changing either unit list shows the inch box only for ft-in and reruns the metric-to-imperial
 * conversion.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace GeneralEngineering
{
    /// <summary>
    /// The unit converter: a metric value on the left and its imperial value on the right (feet and inches in
    /// two boxes for ft-in). Typing on either side converts to the other with convertUnit.Convert.
    /// </summary>
    public class UnitConvertor : Form
    {
        private CustomBorderTextBox metricTextBox;
        private ComboBox metricUnitComboBox;
        private Label equalsLabel;
        private CustomBorderTextBox imperialTextBox;
        private ComboBox imperialUnitComboBox;
        private CustomBorderTextBox inchTextBox;
        private Label inchLabel;
        /// <summary>
        /// Set while one handler writes the other side's boxes, so the TextChanged events those
        /// writes raise return at once.
        /// </summary>
        private bool converting;

        public UnitConvertor()
        {
            InitializeComponent();
            // Setting SelectedIndex raises SelectedIndexChanged, so unit_Changed already runs here
            // while the boxes are still empty.
            metricUnitComboBox.SelectedIndex = 0;
            imperialUnitComboBox.SelectedIndex = 0;
        }

        /// <summary>
        /// Metric to imperial (i = 1): the main value goes to the imperial box, the inches of ft-in to the inch box.
        /// </summary>
        private void metric_Changed(object sender, EventArgs e)
        {
            if (converting) return;
            converting = true;
            var (calcTwo, calcFour) = convertUnit.Convert(metricTextBox.Text, metricUnitComboBox.Text, imperialUnitComboBox.Text, imperialUnitComboBox.Text, 1);
            imperialTextBox.Text = calcTwo;
            inchTextBox.Text = calcFour;
            converting = false;
        }

        /// <summary>
        /// Imperial to metric (i = 2): ft-in goes in as one number of inches.
        /// </summary>
        private void imperial_Changed(object sender, EventArgs e)
        {
            if (converting) return;
            converting = true;
            string input = imperialTextBox.Text;
            if (imperialUnitComboBox.Text == "ft-in")
            {
                // A box that does not parse counts as 0, so 5 ft with an empty inch box gives 60,
                // and 5 ft 6 in gives 66.
                double.TryParse(imperialTextBox.Text, out double feet);
                double.TryParse(inchTextBox.Text, out double inches);
                input = (feet * 12 + inches).ToString();
            }
            metricTextBox.Text = convertUnit.Convert(input, metricUnitComboBox.Text, imperialUnitComboBox.Text, imperialUnitComboBox.Text, 2).calcTwo;
            converting = false;
        }

        private void unit_Changed(object sender, EventArgs e)
        {
            bool feetAndInches = imperialUnitComboBox.Text == "ft-in";
            inchTextBox.Visible = feetAndInches;
            inchLabel.Visible = feetAndInches;
            metric_Changed(sender, e);
        }

        private void InitializeComponent()
        {
            this.metricTextBox = new CustomBorderTextBox();
            this.metricUnitComboBox = new ComboBox();
            this.equalsLabel = new Label();
            this.imperialTextBox = new CustomBorderTextBox();
            this.imperialUnitComboBox = new ComboBox();
            this.inchTextBox = new CustomBorderTextBox();
            this.inchLabel = new Label();
            this.SuspendLayout();
            this.metricTextBox.Name = "metricTextBox";
            this.metricTextBox.Location = new Point(10, 12);
            this.metricTextBox.Size = new Size(90, 20);
            this.metricTextBox.TextChanged += new EventHandler(this.metric_Changed);
            this.metricUnitComboBox.Name = "metricUnitComboBox";
            this.metricUnitComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            this.metricUnitComboBox.Items.AddRange(new object[] { "m", "mm", "m²", "mm²" });
            this.metricUnitComboBox.Location = new Point(104, 12);
            this.metricUnitComboBox.Size = new Size(55, 21);
            this.metricUnitComboBox.SelectedIndexChanged += new EventHandler(this.unit_Changed);
            this.equalsLabel.Name = "equalsLabel";
            this.equalsLabel.Text = "=";
            this.equalsLabel.Location = new Point(165, 15);
            this.equalsLabel.Size = new Size(15, 15);
            this.imperialTextBox.Name = "imperialTextBox";
            this.imperialTextBox.Location = new Point(184, 12);
            this.imperialTextBox.Size = new Size(90, 20);
            this.imperialTextBox.TextChanged += new EventHandler(this.imperial_Changed);
            this.imperialUnitComboBox.Name = "imperialUnitComboBox";
            this.imperialUnitComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            this.imperialUnitComboBox.Items.AddRange(new object[] { "ft", "ft-in", "in", "ft²", "in²" });
            this.imperialUnitComboBox.Location = new Point(278, 12);
            this.imperialUnitComboBox.Size = new Size(55, 21);
            this.imperialUnitComboBox.SelectedIndexChanged += new EventHandler(this.unit_Changed);
            this.inchTextBox.Name = "inchTextBox";
            this.inchTextBox.Location = new Point(338, 12);
            this.inchTextBox.Size = new Size(50, 20);
            this.inchTextBox.TextChanged += new EventHandler(this.imperial_Changed);
            this.inchLabel.Name = "inchLabel";
            this.inchLabel.Text = "in";
            this.inchLabel.Location = new Point(392, 15);
            this.inchLabel.Size = new Size(20, 15);
            this.ClientSize = new Size(420, 45);
            this.Controls.AddRange(new Control[] { this.metricTextBox, this.metricUnitComboBox, this.equalsLabel, this.imperialTextBox, this.imperialUnitComboBox, this.inchTextBox, this.inchLabel });
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.Name = "UnitConvertor";
            this.Text = "Unit Convertor";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
