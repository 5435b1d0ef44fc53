namespace PipeApp
{
    partial class RiserSetupForm
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.UnitGroupBox = new System.Windows.Forms.GroupBox();
            this.metricRadioButton = new System.Windows.Forms.RadioButton();
            this.imperialRadioButton = new System.Windows.Forms.RadioButton();
            this.riserTypeGroupBox = new System.Windows.Forms.GroupBox();
            this.flexibleRadioButton = new System.Windows.Forms.RadioButton();
            this.sprigRadioButton = new System.Windows.Forms.RadioButton();
            this.dropRadioButton = new System.Windows.Forms.RadioButton();
            this.riserNippleRadioButton = new System.Windows.Forms.RadioButton();
            this.riserLenghtGroupBox = new System.Windows.Forms.GroupBox();
            this.eqvUnitLabel = new System.Windows.Forms.Label();
            this.pressureUnitLabel = new System.Windows.Forms.Label();
            this.eqvTextBox = new System.Windows.Forms.TextBox();
            this.pressureTextBox = new System.Windows.Forms.TextBox();
            this.eqvRadioButton = new System.Windows.Forms.RadioButton();
            this.pressureRadioButton = new System.Windows.Forms.RadioButton();
            this.diameterComboBox = new System.Windows.Forms.ComboBox();
            this.label2 = new System.Windows.Forms.Label();
            this.riserLenghtUnitLabel = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.riserLenghtTextBox = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.rotationAngleUpDown = new System.Windows.Forms.NumericUpDown();
            this.attsPictureBox = new System.Windows.Forms.PictureBox();
            this.btnDrawMain = new System.Windows.Forms.Button();
            this.label4 = new System.Windows.Forms.Label();
            this.TextHeightTxtBox = new System.Windows.Forms.TextBox();
            this.UnitGroupBox.SuspendLayout();
            this.riserTypeGroupBox.SuspendLayout();
            this.riserLenghtGroupBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.rotationAngleUpDown)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.attsPictureBox)).BeginInit();
            this.SuspendLayout();
            // 
            // UnitGroupBox
            // 
            this.UnitGroupBox.Controls.Add(this.metricRadioButton);
            this.UnitGroupBox.Controls.Add(this.imperialRadioButton);
            this.UnitGroupBox.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold);
            this.UnitGroupBox.ForeColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.UnitGroupBox.Location = new System.Drawing.Point(222, 10);
            this.UnitGroupBox.Name = "UnitGroupBox";
            this.UnitGroupBox.Size = new System.Drawing.Size(190, 55);
            this.UnitGroupBox.TabIndex = 1;
            this.UnitGroupBox.TabStop = false;
            this.UnitGroupBox.Text = "Unit";
            // 
            // metricRadioButton
            // 
            this.metricRadioButton.AutoSize = true;
            this.metricRadioButton.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.metricRadioButton.Location = new System.Drawing.Point(101, 23);
            this.metricRadioButton.Name = "metricRadioButton";
            this.metricRadioButton.Size = new System.Drawing.Size(61, 20);
            this.metricRadioButton.TabIndex = 1;
            this.metricRadioButton.Text = "Metric";
            this.metricRadioButton.UseVisualStyleBackColor = true;
            this.metricRadioButton.CheckedChanged += new System.EventHandler(this.unitRadioButton_CheckedChanged);
            // 
            // imperialRadioButton
            // 
            this.imperialRadioButton.AutoSize = true;
            this.imperialRadioButton.Checked = true;
            this.imperialRadioButton.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.imperialRadioButton.Location = new System.Drawing.Point(12, 23);
            this.imperialRadioButton.Name = "imperialRadioButton";
            this.imperialRadioButton.Size = new System.Drawing.Size(70, 20);
            this.imperialRadioButton.TabIndex = 0;
            this.imperialRadioButton.TabStop = true;
            this.imperialRadioButton.Text = "Imperial";
            this.imperialRadioButton.UseVisualStyleBackColor = true;
            this.imperialRadioButton.CheckedChanged += new System.EventHandler(this.unitRadioButton_CheckedChanged);
            // 
            // riserTypeGroupBox
            // 
            this.riserTypeGroupBox.Controls.Add(this.flexibleRadioButton);
            this.riserTypeGroupBox.Controls.Add(this.sprigRadioButton);
            this.riserTypeGroupBox.Controls.Add(this.dropRadioButton);
            this.riserTypeGroupBox.Controls.Add(this.riserNippleRadioButton);
            this.riserTypeGroupBox.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold);
            this.riserTypeGroupBox.ForeColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.riserTypeGroupBox.Location = new System.Drawing.Point(8, 10);
            this.riserTypeGroupBox.Name = "riserTypeGroupBox";
            this.riserTypeGroupBox.Size = new System.Drawing.Size(208, 80);
            this.riserTypeGroupBox.TabIndex = 2;
            this.riserTypeGroupBox.TabStop = false;
            this.riserTypeGroupBox.Text = "Connection Type";
            // 
            // flexibleRadioButton
            // 
            this.flexibleRadioButton.AutoSize = true;
            this.flexibleRadioButton.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.flexibleRadioButton.Location = new System.Drawing.Point(8, 49);
            this.flexibleRadioButton.Name = "flexibleRadioButton";
            this.flexibleRadioButton.Size = new System.Drawing.Size(104, 20);
            this.flexibleRadioButton.TabIndex = 3;
            this.flexibleRadioButton.Text = "Flexible Hoze";
            this.flexibleRadioButton.UseVisualStyleBackColor = true;
            this.flexibleRadioButton.CheckedChanged += new System.EventHandler(this.typesRadioButton_CheckedChanged);
            // 
            // sprigRadioButton
            // 
            this.sprigRadioButton.AutoSize = true;
            this.sprigRadioButton.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.sprigRadioButton.Location = new System.Drawing.Point(130, 49);
            this.sprigRadioButton.Name = "sprigRadioButton";
            this.sprigRadioButton.Size = new System.Drawing.Size(55, 20);
            this.sprigRadioButton.TabIndex = 2;
            this.sprigRadioButton.Text = "Sprig";
            this.sprigRadioButton.UseVisualStyleBackColor = true;
            this.sprigRadioButton.CheckedChanged += new System.EventHandler(this.typesRadioButton_CheckedChanged);
            // 
            // dropRadioButton
            // 
            this.dropRadioButton.AutoSize = true;
            this.dropRadioButton.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.dropRadioButton.Location = new System.Drawing.Point(130, 23);
            this.dropRadioButton.Name = "dropRadioButton";
            this.dropRadioButton.Size = new System.Drawing.Size(52, 20);
            this.dropRadioButton.TabIndex = 1;
            this.dropRadioButton.Text = "Drop";
            this.dropRadioButton.UseVisualStyleBackColor = true;
            this.dropRadioButton.CheckedChanged += new System.EventHandler(this.typesRadioButton_CheckedChanged);
            // 
            // riserNippleRadioButton
            // 
            this.riserNippleRadioButton.AutoSize = true;
            this.riserNippleRadioButton.Checked = true;
            this.riserNippleRadioButton.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.riserNippleRadioButton.Location = new System.Drawing.Point(8, 23);
            this.riserNippleRadioButton.Name = "riserNippleRadioButton";
            this.riserNippleRadioButton.Size = new System.Drawing.Size(95, 20);
            this.riserNippleRadioButton.TabIndex = 0;
            this.riserNippleRadioButton.TabStop = true;
            this.riserNippleRadioButton.Text = "Riser Nipple";
            this.riserNippleRadioButton.UseVisualStyleBackColor = true;
            this.riserNippleRadioButton.CheckedChanged += new System.EventHandler(this.typesRadioButton_CheckedChanged);
            // 
            // riserLenghtGroupBox
            // 
            this.riserLenghtGroupBox.Controls.Add(this.eqvUnitLabel);
            this.riserLenghtGroupBox.Controls.Add(this.pressureUnitLabel);
            this.riserLenghtGroupBox.Controls.Add(this.eqvTextBox);
            this.riserLenghtGroupBox.Controls.Add(this.pressureTextBox);
            this.riserLenghtGroupBox.Controls.Add(this.eqvRadioButton);
            this.riserLenghtGroupBox.Controls.Add(this.pressureRadioButton);
            this.riserLenghtGroupBox.Controls.Add(this.diameterComboBox);
            this.riserLenghtGroupBox.Controls.Add(this.label2);
            this.riserLenghtGroupBox.Controls.Add(this.riserLenghtUnitLabel);
            this.riserLenghtGroupBox.Controls.Add(this.label1);
            this.riserLenghtGroupBox.Controls.Add(this.riserLenghtTextBox);
            this.riserLenghtGroupBox.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold);
            this.riserLenghtGroupBox.ForeColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.riserLenghtGroupBox.Location = new System.Drawing.Point(8, 91);
            this.riserLenghtGroupBox.Name = "riserLenghtGroupBox";
            this.riserLenghtGroupBox.Size = new System.Drawing.Size(208, 159);
            this.riserLenghtGroupBox.TabIndex = 3;
            this.riserLenghtGroupBox.TabStop = false;
            this.riserLenghtGroupBox.Text = "Riser Properties";
            // 
            // eqvUnitLabel
            // 
            this.eqvUnitLabel.AutoSize = true;
            this.eqvUnitLabel.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.eqvUnitLabel.Location = new System.Drawing.Point(178, 127);
            this.eqvUnitLabel.Name = "eqvUnitLabel";
            this.eqvUnitLabel.Size = new System.Drawing.Size(13, 15);
            this.eqvUnitLabel.TabIndex = 18;
            this.eqvUnitLabel.Text = "ft";
            // 
            // pressureUnitLabel
            // 
            this.pressureUnitLabel.AutoSize = true;
            this.pressureUnitLabel.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.pressureUnitLabel.Location = new System.Drawing.Point(178, 95);
            this.pressureUnitLabel.Name = "pressureUnitLabel";
            this.pressureUnitLabel.Size = new System.Drawing.Size(26, 15);
            this.pressureUnitLabel.TabIndex = 17;
            this.pressureUnitLabel.Text = "PSI";
            // 
            // eqvTextBox
            // 
            this.eqvTextBox.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.eqvTextBox.Location = new System.Drawing.Point(116, 124);
            this.eqvTextBox.Name = "eqvTextBox";
            this.eqvTextBox.Size = new System.Drawing.Size(57, 22);
            this.eqvTextBox.TabIndex = 16;
            this.eqvTextBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.numberOnlyTextBox_KeyPress);
            // 
            // pressureTextBox
            // 
            this.pressureTextBox.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.pressureTextBox.Location = new System.Drawing.Point(116, 92);
            this.pressureTextBox.Name = "pressureTextBox";
            this.pressureTextBox.Size = new System.Drawing.Size(57, 22);
            this.pressureTextBox.TabIndex = 15;
            this.pressureTextBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.numberOnlyTextBox_KeyPress);
            // 
            // eqvRadioButton
            // 
            this.eqvRadioButton.AutoSize = true;
            this.eqvRadioButton.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.eqvRadioButton.Location = new System.Drawing.Point(6, 124);
            this.eqvRadioButton.Name = "eqvRadioButton";
            this.eqvRadioButton.Size = new System.Drawing.Size(96, 20);
            this.eqvRadioButton.TabIndex = 14;
            this.eqvRadioButton.TabStop = true;
            this.eqvRadioButton.Text = "Eqv. Length:";
            this.eqvRadioButton.UseVisualStyleBackColor = true;
            this.eqvRadioButton.CheckedChanged += new System.EventHandler(this.eqvRadioButton_CheckedChanged);
            // 
            // pressureRadioButton
            // 
            this.pressureRadioButton.AutoSize = true;
            this.pressureRadioButton.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.pressureRadioButton.Location = new System.Drawing.Point(6, 92);
            this.pressureRadioButton.Name = "pressureRadioButton";
            this.pressureRadioButton.Size = new System.Drawing.Size(116, 20);
            this.pressureRadioButton.TabIndex = 13;
            this.pressureRadioButton.TabStop = true;
            this.pressureRadioButton.Text = "Pressure Drop: ";
            this.pressureRadioButton.UseVisualStyleBackColor = true;
            this.pressureRadioButton.CheckedChanged += new System.EventHandler(this.pressureRadioButton_CheckedChanged);
            // 
            // diameterComboBox
            // 
            this.diameterComboBox.BackColor = System.Drawing.Color.SteelBlue;
            this.diameterComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.diameterComboBox.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.diameterComboBox.Font = new System.Drawing.Font("Arial", 9F);
            this.diameterComboBox.ForeColor = System.Drawing.Color.White;
            this.diameterComboBox.FormattingEnabled = true;
            this.diameterComboBox.Location = new System.Drawing.Point(75, 58);
            this.diameterComboBox.Name = "diameterComboBox";
            this.diameterComboBox.Size = new System.Drawing.Size(98, 23);
            this.diameterComboBox.TabIndex = 9;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label2.ForeColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.label2.Location = new System.Drawing.Point(6, 60);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(63, 16);
            this.label2.TabIndex = 10;
            this.label2.Text = "Diameter:";
            // 
            // riserLenghtUnitLabel
            // 
            this.riserLenghtUnitLabel.AutoSize = true;
            this.riserLenghtUnitLabel.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.riserLenghtUnitLabel.Location = new System.Drawing.Point(178, 30);
            this.riserLenghtUnitLabel.Name = "riserLenghtUnitLabel";
            this.riserLenghtUnitLabel.Size = new System.Drawing.Size(17, 15);
            this.riserLenghtUnitLabel.TabIndex = 7;
            this.riserLenghtUnitLabel.Text = "in";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(4, 29);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(84, 16);
            this.label1.TabIndex = 6;
            this.label1.Text = "Riser Length:";
            // 
            // riserLenghtTextBox
            // 
            this.riserLenghtTextBox.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.riserLenghtTextBox.Location = new System.Drawing.Point(116, 27);
            this.riserLenghtTextBox.Name = "riserLenghtTextBox";
            this.riserLenghtTextBox.Size = new System.Drawing.Size(57, 22);
            this.riserLenghtTextBox.TabIndex = 0;
            this.riserLenghtTextBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.numberOnlyTextBox_KeyPress);
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label3.ForeColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.label3.Location = new System.Drawing.Point(225, 203);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(95, 16);
            this.label3.TabIndex = 8;
            this.label3.Text = "Rotation Angle:";
            // 
            // rotationAngleUpDown
            // 
            this.rotationAngleUpDown.Increment = new decimal(new int[] { 45, 0, 0, 0 });
            this.rotationAngleUpDown.Location = new System.Drawing.Point(326, 201);
            this.rotationAngleUpDown.Maximum = new decimal(new int[] { 360, 0, 0, 0 });
            this.rotationAngleUpDown.Minimum = new decimal(new int[] { 45, 0, 0, -2147483648 });
            this.rotationAngleUpDown.Name = "rotationAngleUpDown";
            this.rotationAngleUpDown.ReadOnly = true;
            this.rotationAngleUpDown.Size = new System.Drawing.Size(86, 20);
            this.rotationAngleUpDown.TabIndex = 4;
            this.rotationAngleUpDown.Tag = "";
            this.rotationAngleUpDown.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.rotationAngleUpDown.ValueChanged += new System.EventHandler(this.rotationAngleUpDown_ValueChanged);
            // 
            // attsPictureBox
            // 
            this.attsPictureBox.BackgroundImage = global::PipeApp.Properties.Resources._0;
            this.attsPictureBox.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.attsPictureBox.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.attsPictureBox.Location = new System.Drawing.Point(224, 72);
            this.attsPictureBox.Name = "attsPictureBox";
            this.attsPictureBox.Size = new System.Drawing.Size(190, 122);
            this.attsPictureBox.TabIndex = 6;
            this.attsPictureBox.TabStop = false;
            // 
            // btnDrawMain
            // 
            this.btnDrawMain.BackColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.btnDrawMain.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnDrawMain.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnDrawMain.ForeColor = System.Drawing.Color.White;
            this.btnDrawMain.Location = new System.Drawing.Point(8, 256);
            this.btnDrawMain.Name = "btnDrawMain";
            this.btnDrawMain.Size = new System.Drawing.Size(406, 29);
            this.btnDrawMain.TabIndex = 0;
            this.btnDrawMain.Text = "Done";
            this.btnDrawMain.UseVisualStyleBackColor = false;
            this.btnDrawMain.Click += new System.EventHandler(this.btnDrawMain_Click);
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label4.ForeColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.label4.Location = new System.Drawing.Point(225, 230);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(76, 16);
            this.label4.TabIndex = 9;
            this.label4.Text = "Text Height:";
            this.label4.Click += new System.EventHandler(this.label4_Click);
            // 
            // TextHeightTxtBox
            // 
            this.TextHeightTxtBox.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.TextHeightTxtBox.Location = new System.Drawing.Point(326, 227);
            this.TextHeightTxtBox.Name = "TextHeightTxtBox";
            this.TextHeightTxtBox.Size = new System.Drawing.Size(86, 22);
            this.TextHeightTxtBox.TabIndex = 11;
            this.TextHeightTxtBox.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            this.TextHeightTxtBox.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.numberOnlyTextBox_KeyPress);
            // 
            // RiserSetupForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(422, 294);
            this.Controls.Add(this.TextHeightTxtBox);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.btnDrawMain);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.rotationAngleUpDown);
            this.Controls.Add(this.attsPictureBox);
            this.Controls.Add(this.riserLenghtGroupBox);
            this.Controls.Add(this.riserTypeGroupBox);
            this.Controls.Add(this.UnitGroupBox);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.Name = "RiserSetupForm";
            this.Text = "Insert Connection";
            this.Load += new System.EventHandler(this.RiserSetupForm_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.RiserSetupForm_KeyDown);
            this.UnitGroupBox.ResumeLayout(false);
            this.UnitGroupBox.PerformLayout();
            this.riserTypeGroupBox.ResumeLayout(false);
            this.riserTypeGroupBox.PerformLayout();
            this.riserLenghtGroupBox.ResumeLayout(false);
            this.riserLenghtGroupBox.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.rotationAngleUpDown)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.attsPictureBox)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private System.Windows.Forms.GroupBox UnitGroupBox;
        private System.Windows.Forms.RadioButton metricRadioButton;
        private System.Windows.Forms.RadioButton imperialRadioButton;
        private System.Windows.Forms.GroupBox riserTypeGroupBox;
        private System.Windows.Forms.RadioButton dropRadioButton;
        private System.Windows.Forms.RadioButton riserNippleRadioButton;
        private System.Windows.Forms.GroupBox riserLenghtGroupBox;
        private System.Windows.Forms.TextBox riserLenghtTextBox;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.NumericUpDown rotationAngleUpDown;
        private System.Windows.Forms.PictureBox attsPictureBox;
        private System.Windows.Forms.Button btnDrawMain;
        private System.Windows.Forms.Label riserLenghtUnitLabel;
        private System.Windows.Forms.ComboBox diameterComboBox;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.TextBox TextHeightTxtBox;
        private System.Windows.Forms.RadioButton flexibleRadioButton;
        private System.Windows.Forms.RadioButton sprigRadioButton;
        private System.Windows.Forms.RadioButton pressureRadioButton;
        private System.Windows.Forms.RadioButton eqvRadioButton;
        private System.Windows.Forms.TextBox eqvTextBox;
        private System.Windows.Forms.TextBox pressureTextBox;
        private System.Windows.Forms.Label pressureUnitLabel;
        private System.Windows.Forms.Label eqvUnitLabel;
    }
}
