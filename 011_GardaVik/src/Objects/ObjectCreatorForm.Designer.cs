namespace GardaVik.Objects
{
    partial class ObjectCreatorForm
    {
        private System.ComponentModel.IContainer components = null;
        private CustomBorderTextBox txtDeflectorHeight;
        private System.Windows.Forms.Button btnDraw;
        private CustomBorderTextBox txtSplrScale;
        private System.Windows.Forms.RadioButton rdnCeilingFan;
        private System.Windows.Forms.GroupBox objectType;
        private System.Windows.Forms.RadioButton rdnLighting;
        private System.Windows.Forms.RadioButton rdnOven;
        private System.Windows.Forms.GroupBox groupBoxLocation;
        private System.Windows.Forms.RadioButton rdnOpen;
        private System.Windows.Forms.RadioButton rdnWall;
        private System.Windows.Forms.RadioButton rdnFirePlace;
        private System.Windows.Forms.RadioButton rdnDefuser;
        private CustomBorderTextBox txtMaxDefHeight;
        private System.Windows.Forms.Label lblWattage;
        private System.Windows.Forms.Button btnSelect;
        private System.Windows.Forms.GroupBox groupBoxData;
        private System.Windows.Forms.RadioButton rdnRectangular;
        private System.Windows.Forms.RadioButton rdnCircular;
        private System.Windows.Forms.NumericUpDown Wattage_Numeric;
        private System.Windows.Forms.RadioButton CableTrayRadio;
        private System.Windows.Forms.RadioButton PipeButtonRadio;
        private System.Windows.Forms.GroupBox objectGroupBox;
        private System.Windows.Forms.Label ElevationLabel;
        private System.Windows.Forms.Label ThicknessLabel;
        private System.Windows.Forms.TextBox elevation_txtBox;
        private System.Windows.Forms.TextBox thickness_txtBox;
        private System.Windows.Forms.RadioButton rdn_Joist;
        private System.Windows.Forms.RadioButton rdn_truss;
        private System.Windows.Forms.Label lblElevation_Unit;
        private System.Windows.Forms.Label lblThickness_unit;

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
            this.btnDraw = new System.Windows.Forms.Button();
            this.rdnCeilingFan = new System.Windows.Forms.RadioButton();
            this.objectType = new System.Windows.Forms.GroupBox();
            this.rdn_Joist = new System.Windows.Forms.RadioButton();
            this.rdn_truss = new System.Windows.Forms.RadioButton();
            this.CableTrayRadio = new System.Windows.Forms.RadioButton();
            this.PipeButtonRadio = new System.Windows.Forms.RadioButton();
            this.rdnFirePlace = new System.Windows.Forms.RadioButton();
            this.rdnDefuser = new System.Windows.Forms.RadioButton();
            this.rdnLighting = new System.Windows.Forms.RadioButton();
            this.rdnOven = new System.Windows.Forms.RadioButton();
            this.groupBoxLocation = new System.Windows.Forms.GroupBox();
            this.rdnOpen = new System.Windows.Forms.RadioButton();
            this.rdnWall = new System.Windows.Forms.RadioButton();
            this.lblWattage = new System.Windows.Forms.Label();
            this.btnSelect = new System.Windows.Forms.Button();
            this.groupBoxData = new System.Windows.Forms.GroupBox();
            this.Wattage_Numeric = new System.Windows.Forms.NumericUpDown();
            this.rdnRectangular = new System.Windows.Forms.RadioButton();
            this.rdnCircular = new System.Windows.Forms.RadioButton();
            this.txtSplrScale = new CustomBorderTextBox();
            this.txtMaxDefHeight = new CustomBorderTextBox();
            this.txtDeflectorHeight = new CustomBorderTextBox();
            this.objectGroupBox = new System.Windows.Forms.GroupBox();
            this.lblThickness_unit = new System.Windows.Forms.Label();
            this.lblElevation_Unit = new System.Windows.Forms.Label();
            this.thickness_txtBox = new System.Windows.Forms.TextBox();
            this.elevation_txtBox = new System.Windows.Forms.TextBox();
            this.ElevationLabel = new System.Windows.Forms.Label();
            this.ThicknessLabel = new System.Windows.Forms.Label();
            this.objectType.SuspendLayout();
            this.groupBoxLocation.SuspendLayout();
            this.groupBoxData.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.Wattage_Numeric)).BeginInit();
            this.objectGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnDraw
            // 
            this.btnDraw.BackColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.btnDraw.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnDraw.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold);
            this.btnDraw.ForeColor = System.Drawing.Color.White;
            this.btnDraw.Location = new System.Drawing.Point(8, 256);
            this.btnDraw.Margin = new System.Windows.Forms.Padding(2);
            this.btnDraw.Name = "btnDraw";
            this.btnDraw.Size = new System.Drawing.Size(113, 29);
            this.btnDraw.TabIndex = 0;
            this.btnDraw.Text = "Draw Object";
            this.btnDraw.UseVisualStyleBackColor = false;
            this.btnDraw.Click += new System.EventHandler(this.btnDraw_Click);
            // 
            // rdnCeilingFan
            // 
            this.rdnCeilingFan.AutoSize = true;
            this.rdnCeilingFan.Font = new System.Drawing.Font("Arial", 9F);
            this.rdnCeilingFan.Location = new System.Drawing.Point(6, 23);
            this.rdnCeilingFan.Name = "rdnCeilingFan";
            this.rdnCeilingFan.Size = new System.Drawing.Size(88, 19);
            this.rdnCeilingFan.TabIndex = 0;
            this.rdnCeilingFan.TabStop = true;
            this.rdnCeilingFan.Text = "Ceiling Fan";
            this.rdnCeilingFan.UseVisualStyleBackColor = true;
            this.rdnCeilingFan.CheckedChanged += new System.EventHandler(this.rdnCeilingFan_CheckedChanged);
            // 
            // objectType
            // 
            this.objectType.BackColor = System.Drawing.Color.Transparent;
            this.objectType.Controls.Add(this.rdn_Joist);
            this.objectType.Controls.Add(this.rdn_truss);
            this.objectType.Controls.Add(this.CableTrayRadio);
            this.objectType.Controls.Add(this.PipeButtonRadio);
            this.objectType.Controls.Add(this.rdnFirePlace);
            this.objectType.Controls.Add(this.rdnDefuser);
            this.objectType.Controls.Add(this.rdnLighting);
            this.objectType.Controls.Add(this.rdnOven);
            this.objectType.Controls.Add(this.rdnCeilingFan);
            this.objectType.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold);
            this.objectType.ForeColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.objectType.Location = new System.Drawing.Point(9, 6);
            this.objectType.Name = "objectType";
            this.objectType.Size = new System.Drawing.Size(112, 246);
            this.objectType.TabIndex = 10;
            this.objectType.TabStop = false;
            this.objectType.Text = "Object Type";
            // 
            // rdn_Joist
            // 
            this.rdn_Joist.AccessibleRole = System.Windows.Forms.AccessibleRole.Default;
            this.rdn_Joist.AutoSize = true;
            this.rdn_Joist.Font = new System.Drawing.Font("Arial", 9F);
            this.rdn_Joist.Location = new System.Drawing.Point(6, 223);
            this.rdn_Joist.Name = "rdn_Joist";
            this.rdn_Joist.Size = new System.Drawing.Size(51, 19);
            this.rdn_Joist.TabIndex = 8;
            this.rdn_Joist.TabStop = true;
            this.rdn_Joist.Text = "Joist";
            this.rdn_Joist.UseVisualStyleBackColor = true;
            this.rdn_Joist.CheckedChanged += new System.EventHandler(this.rdn_Joist_CheckedChanged);
            // 
            // rdn_truss
            // 
            this.rdn_truss.AccessibleRole = System.Windows.Forms.AccessibleRole.Default;
            this.rdn_truss.AutoSize = true;
            this.rdn_truss.Font = new System.Drawing.Font("Arial", 9F);
            this.rdn_truss.Location = new System.Drawing.Point(6, 198);
            this.rdn_truss.Name = "rdn_truss";
            this.rdn_truss.Size = new System.Drawing.Size(57, 19);
            this.rdn_truss.TabIndex = 7;
            this.rdn_truss.TabStop = true;
            this.rdn_truss.Text = "Truss";
            this.rdn_truss.UseVisualStyleBackColor = true;
            this.rdn_truss.CheckedChanged += new System.EventHandler(this.rdn_truss_CheckedChanged);
            // 
            // CableTrayRadio
            // 
            this.CableTrayRadio.AccessibleRole = System.Windows.Forms.AccessibleRole.Default;
            this.CableTrayRadio.AutoSize = true;
            this.CableTrayRadio.Font = new System.Drawing.Font("Arial", 9F);
            this.CableTrayRadio.Location = new System.Drawing.Point(6, 173);
            this.CableTrayRadio.Name = "CableTrayRadio";
            this.CableTrayRadio.Size = new System.Drawing.Size(84, 19);
            this.CableTrayRadio.TabIndex = 6;
            this.CableTrayRadio.TabStop = true;
            this.CableTrayRadio.Text = "Cable Tray";
            this.CableTrayRadio.UseVisualStyleBackColor = true;
            this.CableTrayRadio.CheckedChanged += new System.EventHandler(this.CableTrayRadio_CheckedChanged);
            // 
            // PipeButtonRadio
            // 
            this.PipeButtonRadio.AccessibleRole = System.Windows.Forms.AccessibleRole.Default;
            this.PipeButtonRadio.AutoSize = true;
            this.PipeButtonRadio.Font = new System.Drawing.Font("Arial", 9F);
            this.PipeButtonRadio.Location = new System.Drawing.Point(6, 148);
            this.PipeButtonRadio.Name = "PipeButtonRadio";
            this.PipeButtonRadio.Size = new System.Drawing.Size(50, 19);
            this.PipeButtonRadio.TabIndex = 5;
            this.PipeButtonRadio.TabStop = true;
            this.PipeButtonRadio.Text = "Pipe";
            this.PipeButtonRadio.UseVisualStyleBackColor = true;
            this.PipeButtonRadio.CheckedChanged += new System.EventHandler(this.radioButton1_CheckedChanged);
            // 
            // rdnFirePlace
            // 
            this.rdnFirePlace.AutoSize = true;
            this.rdnFirePlace.Font = new System.Drawing.Font("Arial", 9F);
            this.rdnFirePlace.Location = new System.Drawing.Point(6, 123);
            this.rdnFirePlace.Name = "rdnFirePlace";
            this.rdnFirePlace.Size = new System.Drawing.Size(80, 19);
            this.rdnFirePlace.TabIndex = 4;
            this.rdnFirePlace.TabStop = true;
            this.rdnFirePlace.Text = "Fire Place";
            this.rdnFirePlace.UseVisualStyleBackColor = true;
            this.rdnFirePlace.CheckedChanged += new System.EventHandler(this.rdnFirePlace_CheckedChanged);
            // 
            // rdnDefuser
            // 
            this.rdnDefuser.AccessibleRole = System.Windows.Forms.AccessibleRole.Default;
            this.rdnDefuser.AutoSize = true;
            this.rdnDefuser.Font = new System.Drawing.Font("Arial", 9F);
            this.rdnDefuser.Location = new System.Drawing.Point(6, 98);
            this.rdnDefuser.Name = "rdnDefuser";
            this.rdnDefuser.Size = new System.Drawing.Size(68, 19);
            this.rdnDefuser.TabIndex = 3;
            this.rdnDefuser.TabStop = true;
            this.rdnDefuser.Text = "Diffuser";
            this.rdnDefuser.UseVisualStyleBackColor = true;
            this.rdnDefuser.CheckedChanged += new System.EventHandler(this.rdnDefuser_CheckedChanged);
            // 
            // rdnLighting
            // 
            this.rdnLighting.AutoSize = true;
            this.rdnLighting.Font = new System.Drawing.Font("Arial", 9F);
            this.rdnLighting.Location = new System.Drawing.Point(6, 73);
            this.rdnLighting.Name = "rdnLighting";
            this.rdnLighting.Size = new System.Drawing.Size(69, 19);
            this.rdnLighting.TabIndex = 2;
            this.rdnLighting.TabStop = true;
            this.rdnLighting.Text = "Lighting";
            this.rdnLighting.UseVisualStyleBackColor = true;
            this.rdnLighting.CheckedChanged += new System.EventHandler(this.rdnLighting_CheckedChanged);
            // 
            // rdnOven
            // 
            this.rdnOven.AutoSize = true;
            this.rdnOven.Font = new System.Drawing.Font("Arial", 9F);
            this.rdnOven.Location = new System.Drawing.Point(6, 48);
            this.rdnOven.Name = "rdnOven";
            this.rdnOven.Size = new System.Drawing.Size(53, 19);
            this.rdnOven.TabIndex = 1;
            this.rdnOven.TabStop = true;
            this.rdnOven.Text = "Oven";
            this.rdnOven.UseVisualStyleBackColor = true;
            this.rdnOven.CheckedChanged += new System.EventHandler(this.rdnOven_CheckedChanged);
            // 
            // groupBoxLocation
            // 
            this.groupBoxLocation.BackColor = System.Drawing.Color.Transparent;
            this.groupBoxLocation.Controls.Add(this.rdnOpen);
            this.groupBoxLocation.Controls.Add(this.rdnWall);
            this.groupBoxLocation.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold);
            this.groupBoxLocation.ForeColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.groupBoxLocation.Location = new System.Drawing.Point(127, 6);
            this.groupBoxLocation.Name = "groupBoxLocation";
            this.groupBoxLocation.Size = new System.Drawing.Size(155, 62);
            this.groupBoxLocation.TabIndex = 9;
            this.groupBoxLocation.TabStop = false;
            this.groupBoxLocation.Text = "Location";
            // 
            // rdnOpen
            // 
            this.rdnOpen.AutoSize = true;
            this.rdnOpen.Font = new System.Drawing.Font("Arial", 9F);
            this.rdnOpen.Location = new System.Drawing.Point(6, 38);
            this.rdnOpen.Name = "rdnOpen";
            this.rdnOpen.Size = new System.Drawing.Size(55, 19);
            this.rdnOpen.TabIndex = 2;
            this.rdnOpen.TabStop = true;
            this.rdnOpen.Text = "Open";
            this.rdnOpen.UseVisualStyleBackColor = true;
            this.rdnOpen.CheckedChanged += new System.EventHandler(this.rdnOpen_CheckedChanged);
            // 
            // rdnWall
            // 
            this.rdnWall.AutoSize = true;
            this.rdnWall.Font = new System.Drawing.Font("Arial", 9F);
            this.rdnWall.Location = new System.Drawing.Point(6, 18);
            this.rdnWall.Name = "rdnWall";
            this.rdnWall.Size = new System.Drawing.Size(49, 19);
            this.rdnWall.TabIndex = 1;
            this.rdnWall.TabStop = true;
            this.rdnWall.Text = "Wall";
            this.rdnWall.UseVisualStyleBackColor = true;
            this.rdnWall.CheckedChanged += new System.EventHandler(this.rdnWall_CheckedChanged);
            // 
            // lblWattage
            // 
            this.lblWattage.AutoSize = true;
            this.lblWattage.Font = new System.Drawing.Font("Arial", 9F);
            this.lblWattage.ForeColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.lblWattage.Location = new System.Drawing.Point(5, 66);
            this.lblWattage.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.lblWattage.Name = "lblWattage";
            this.lblWattage.Size = new System.Drawing.Size(52, 15);
            this.lblWattage.TabIndex = 10;
            this.lblWattage.Text = "Wattage";
            // 
            // btnSelect
            // 
            this.btnSelect.BackColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.btnSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnSelect.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold);
            this.btnSelect.ForeColor = System.Drawing.Color.White;
            this.btnSelect.Location = new System.Drawing.Point(126, 256);
            this.btnSelect.Margin = new System.Windows.Forms.Padding(2);
            this.btnSelect.Name = "btnSelect";
            this.btnSelect.Size = new System.Drawing.Size(156, 29);
            this.btnSelect.TabIndex = 0;
            this.btnSelect.Text = "Select Block";
            this.btnSelect.UseVisualStyleBackColor = false;
            this.btnSelect.Click += new System.EventHandler(this.btnSelect_Click);
            // 
            // groupBoxData
            // 
            this.groupBoxData.BackColor = System.Drawing.Color.Transparent;
            this.groupBoxData.Controls.Add(this.Wattage_Numeric);
            this.groupBoxData.Controls.Add(this.rdnRectangular);
            this.groupBoxData.Controls.Add(this.rdnCircular);
            this.groupBoxData.Controls.Add(this.lblWattage);
            this.groupBoxData.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold);
            this.groupBoxData.ForeColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.groupBoxData.Location = new System.Drawing.Point(127, 71);
            this.groupBoxData.Name = "groupBoxData";
            this.groupBoxData.Size = new System.Drawing.Size(155, 94);
            this.groupBoxData.TabIndex = 9;
            this.groupBoxData.TabStop = false;
            this.groupBoxData.Text = "Object Data";
            // 
            // Wattage_Numeric
            // 
            this.Wattage_Numeric.Location = new System.Drawing.Point(62, 63);
            this.Wattage_Numeric.Maximum = new decimal(new int[] { 500, 0, 0, 0 });
            this.Wattage_Numeric.Minimum = new decimal(new int[] { 1, 0, 0, 0 });
            this.Wattage_Numeric.Name = "Wattage_Numeric";
            this.Wattage_Numeric.Size = new System.Drawing.Size(52, 22);
            this.Wattage_Numeric.TabIndex = 11;
            this.Wattage_Numeric.Value = new decimal(new int[] { 15, 0, 0, 0 });
            // 
            // rdnRectangular
            // 
            this.rdnRectangular.AccessibleRole = System.Windows.Forms.AccessibleRole.Default;
            this.rdnRectangular.AutoSize = true;
            this.rdnRectangular.Font = new System.Drawing.Font("Arial", 9F);
            this.rdnRectangular.Location = new System.Drawing.Point(6, 40);
            this.rdnRectangular.Name = "rdnRectangular";
            this.rdnRectangular.Size = new System.Drawing.Size(92, 19);
            this.rdnRectangular.TabIndex = 3;
            this.rdnRectangular.TabStop = true;
            this.rdnRectangular.Text = "Rectangular";
            this.rdnRectangular.UseVisualStyleBackColor = true;
            this.rdnRectangular.CheckedChanged += new System.EventHandler(this.rdnRectangular_CheckedChanged);
            // 
            // rdnCircular
            // 
            this.rdnCircular.AccessibleRole = System.Windows.Forms.AccessibleRole.Default;
            this.rdnCircular.AutoSize = true;
            this.rdnCircular.Font = new System.Drawing.Font("Arial", 9F);
            this.rdnCircular.Location = new System.Drawing.Point(6, 18);
            this.rdnCircular.Name = "rdnCircular";
            this.rdnCircular.Size = new System.Drawing.Size(68, 19);
            this.rdnCircular.TabIndex = 3;
            this.rdnCircular.TabStop = true;
            this.rdnCircular.Text = "Circular";
            this.rdnCircular.UseVisualStyleBackColor = true;
            this.rdnCircular.CheckedChanged += new System.EventHandler(this.rdnCircular_CheckedChanged);
            // 
            // txtSplrScale
            // 
            this.txtSplrScale.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(178)));
            this.txtSplrScale.Location = new System.Drawing.Point(174, 84);
            this.txtSplrScale.Margin = new System.Windows.Forms.Padding(2);
            this.txtSplrScale.Name = "txtSplrScale";
            this.txtSplrScale.Size = new System.Drawing.Size(109, 20);
            this.txtSplrScale.TabIndex = 5;
            // 
            // txtMaxDefHeight
            // 
            this.txtMaxDefHeight.BackColor = System.Drawing.SystemColors.InactiveCaptionText;
            this.txtMaxDefHeight.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtMaxDefHeight.Location = new System.Drawing.Point(198, 44);
            this.txtMaxDefHeight.Margin = new System.Windows.Forms.Padding(2);
            this.txtMaxDefHeight.Name = "txtMaxDefHeight";
            this.txtMaxDefHeight.Size = new System.Drawing.Size(36, 20);
            this.txtMaxDefHeight.TabIndex = 3;
            // 
            // txtDeflectorHeight
            // 
            this.txtDeflectorHeight.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.txtDeflectorHeight.Location = new System.Drawing.Point(198, 20);
            this.txtDeflectorHeight.Margin = new System.Windows.Forms.Padding(2);
            this.txtDeflectorHeight.Name = "txtDeflectorHeight";
            this.txtDeflectorHeight.Size = new System.Drawing.Size(36, 20);
            this.txtDeflectorHeight.TabIndex = 3;
            // 
            // objectGroupBox
            // 
            this.objectGroupBox.BackColor = System.Drawing.Color.Transparent;
            this.objectGroupBox.Controls.Add(this.lblThickness_unit);
            this.objectGroupBox.Controls.Add(this.lblElevation_Unit);
            this.objectGroupBox.Controls.Add(this.thickness_txtBox);
            this.objectGroupBox.Controls.Add(this.elevation_txtBox);
            this.objectGroupBox.Controls.Add(this.ElevationLabel);
            this.objectGroupBox.Controls.Add(this.ThicknessLabel);
            this.objectGroupBox.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold);
            this.objectGroupBox.ForeColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.objectGroupBox.Location = new System.Drawing.Point(126, 168);
            this.objectGroupBox.Name = "objectGroupBox";
            this.objectGroupBox.Size = new System.Drawing.Size(156, 83);
            this.objectGroupBox.TabIndex = 12;
            this.objectGroupBox.TabStop = false;
            this.objectGroupBox.Text = "Object";
            this.objectGroupBox.Enter += new System.EventHandler(this.groupBox1_Enter);
            // 
            // lblThickness_unit
            // 
            this.lblThickness_unit.AutoSize = true;
            this.lblThickness_unit.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblThickness_unit.Location = new System.Drawing.Point(116, 24);
            this.lblThickness_unit.Name = "lblThickness_unit";
            this.lblThickness_unit.Size = new System.Drawing.Size(31, 16);
            this.lblThickness_unit.TabIndex = 18;
            this.lblThickness_unit.Text = "inch";
            this.lblThickness_unit.Click += new System.EventHandler(this.label2_Click_1);
            // 
            // lblElevation_Unit
            // 
            this.lblElevation_Unit.AutoSize = true;
            this.lblElevation_Unit.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblElevation_Unit.Location = new System.Drawing.Point(116, 51);
            this.lblElevation_Unit.Name = "lblElevation_Unit";
            this.lblElevation_Unit.Size = new System.Drawing.Size(31, 16);
            this.lblElevation_Unit.TabIndex = 17;
            this.lblElevation_Unit.Text = "inch";
            this.lblElevation_Unit.Click += new System.EventHandler(this.label1_Click);
            // 
            // thickness_txtBox
            // 
            this.thickness_txtBox.Location = new System.Drawing.Point(70, 21);
            this.thickness_txtBox.Name = "thickness_txtBox";
            this.thickness_txtBox.Size = new System.Drawing.Size(42, 22);
            this.thickness_txtBox.TabIndex = 16;
            // 
            // elevation_txtBox
            // 
            this.elevation_txtBox.Location = new System.Drawing.Point(70, 48);
            this.elevation_txtBox.Name = "elevation_txtBox";
            this.elevation_txtBox.Size = new System.Drawing.Size(42, 22);
            this.elevation_txtBox.TabIndex = 15;
            // 
            // ElevationLabel
            // 
            this.ElevationLabel.AutoSize = true;
            this.ElevationLabel.Font = new System.Drawing.Font("Arial", 9F);
            this.ElevationLabel.ForeColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.ElevationLabel.Location = new System.Drawing.Point(5, 52);
            this.ElevationLabel.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.ElevationLabel.Name = "ElevationLabel";
            this.ElevationLabel.Size = new System.Drawing.Size(57, 15);
            this.ElevationLabel.TabIndex = 14;
            this.ElevationLabel.Text = "Elevation";
            this.ElevationLabel.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
            this.ElevationLabel.Click += new System.EventHandler(this.label2_Click);
            // 
            // ThicknessLabel
            // 
            this.ThicknessLabel.AutoSize = true;
            this.ThicknessLabel.Font = new System.Drawing.Font("Arial", 9F);
            this.ThicknessLabel.ForeColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.ThicknessLabel.Location = new System.Drawing.Point(5, 25);
            this.ThicknessLabel.Margin = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.ThicknessLabel.Name = "ThicknessLabel";
            this.ThicknessLabel.Size = new System.Drawing.Size(64, 15);
            this.ThicknessLabel.TabIndex = 12;
            this.ThicknessLabel.Text = "Thickness";
            this.ThicknessLabel.Click += new System.EventHandler(this.thicknessLabel_Click);
            // 
            // ObjectCreatorForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.WhiteSmoke;
            this.ClientSize = new System.Drawing.Size(290, 291);
            this.Controls.Add(this.objectGroupBox);
            this.Controls.Add(this.groupBoxData);
            this.Controls.Add(this.groupBoxLocation);
            this.Controls.Add(this.objectType);
            this.Controls.Add(this.btnSelect);
            this.Controls.Add(this.btnDraw);
            this.ForeColor = System.Drawing.Color.White;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Margin = new System.Windows.Forms.Padding(2);
            this.MaximizeBox = false;
            this.Name = "ObjectCreatorForm";
            this.Text = "Object Creator";
            this.Load += new System.EventHandler(this.RoomInputsForm_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.Inputs_KeyDown);
            this.objectType.ResumeLayout(false);
            this.objectType.PerformLayout();
            this.groupBoxLocation.ResumeLayout(false);
            this.groupBoxLocation.PerformLayout();
            this.groupBoxData.ResumeLayout(false);
            this.groupBoxData.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.Wattage_Numeric)).EndInit();
            this.objectGroupBox.ResumeLayout(false);
            this.objectGroupBox.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
