namespace DefineLayout
{
    partial class DefineLayoutForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(DefineLayoutForm));
            this.btnWallsAndSoffit = new System.Windows.Forms.Button();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.chBoxUseLineweight = new System.Windows.Forms.CheckBox();
            this.LineWeightCombo = new System.Windows.Forms.ComboBox();
            this.rdnMetric = new System.Windows.Forms.RadioButton();
            this.rdnImperial = new System.Windows.Forms.RadioButton();
            this.btnDrawBeams = new System.Windows.Forms.Button();
            this.btnSelectBeams = new System.Windows.Forms.Button();
            this.btnDrawColumn = new System.Windows.Forms.Button();
            this.btnSelectColumn = new System.Windows.Forms.Button();
            this.btnSelectObjects = new System.Windows.Forms.Button();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            this.btnWallsAndSoffit.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(21)))), ((int)(((byte)(87)))), ((int)(((byte)(138)))));
            this.btnWallsAndSoffit.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnWallsAndSoffit.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnWallsAndSoffit.ForeColor = System.Drawing.Color.White;
            this.btnWallsAndSoffit.Location = new System.Drawing.Point(9, 91);
            this.btnWallsAndSoffit.Margin = new System.Windows.Forms.Padding(2);
            this.btnWallsAndSoffit.Name = "btnWallsAndSoffit";
            this.btnWallsAndSoffit.Size = new System.Drawing.Size(221, 29);
            this.btnWallsAndSoffit.TabIndex = 0;
            this.btnWallsAndSoffit.Text = "Draw Walls And soffit";
            this.btnWallsAndSoffit.UseVisualStyleBackColor = false;
            this.btnWallsAndSoffit.Click += new System.EventHandler(this.btnInsertObject_Click);
            // 
            // groupBox1
            // 
            this.groupBox1.BackColor = System.Drawing.Color.Transparent;
            this.groupBox1.Controls.Add(this.chBoxUseLineweight);
            this.groupBox1.Controls.Add(this.LineWeightCombo);
            this.groupBox1.Controls.Add(this.rdnMetric);
            this.groupBox1.Controls.Add(this.rdnImperial);
            this.groupBox1.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBox1.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(21)))), ((int)(((byte)(87)))), ((int)(((byte)(138)))));
            this.groupBox1.Location = new System.Drawing.Point(9, 7);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(221, 75);
            this.groupBox1.TabIndex = 7;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Setting";
            // 
            // chBoxUseLineweight
            // 
            this.chBoxUseLineweight.AutoSize = true;
            this.chBoxUseLineweight.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.chBoxUseLineweight.Location = new System.Drawing.Point(6, 50);
            this.chBoxUseLineweight.Name = "chBoxUseLineweight";
            this.chBoxUseLineweight.Size = new System.Drawing.Size(114, 19);
            this.chBoxUseLineweight.TabIndex = 21;
            this.chBoxUseLineweight.Text = "Use LineWeight";
            this.chBoxUseLineweight.UseVisualStyleBackColor = true;
            this.chBoxUseLineweight.CheckedChanged += new System.EventHandler(this.chBoxUseLineweight_CheckedChanged);
            // 
            // LineWeightCombo
            // 
            this.LineWeightCombo.BackColor = System.Drawing.Color.SteelBlue;
            this.LineWeightCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.LineWeightCombo.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.LineWeightCombo.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.LineWeightCombo.ForeColor = System.Drawing.Color.White;
            this.LineWeightCombo.FormattingEnabled = true;
            this.LineWeightCombo.Location = new System.Drawing.Point(119, 49);
            this.LineWeightCombo.Margin = new System.Windows.Forms.Padding(2);
            this.LineWeightCombo.Name = "LineWeightCombo";
            this.LineWeightCombo.Size = new System.Drawing.Size(101, 21);
            this.LineWeightCombo.TabIndex = 20;
            // 
            // rdnMetric
            // 
            this.rdnMetric.BackColor = System.Drawing.Color.Transparent;
            this.rdnMetric.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rdnMetric.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(21)))), ((int)(((byte)(87)))), ((int)(((byte)(138)))));
            this.rdnMetric.Location = new System.Drawing.Point(83, 18);
            this.rdnMetric.Margin = new System.Windows.Forms.Padding(2);
            this.rdnMetric.Name = "rdnMetric";
            this.rdnMetric.Size = new System.Drawing.Size(90, 21);
            this.rdnMetric.TabIndex = 1;
            this.rdnMetric.TabStop = true;
            this.rdnMetric.Text = "Metric";
            this.rdnMetric.UseVisualStyleBackColor = true;
            // 
            // rdnImperial
            // 
            this.rdnImperial.BackColor = System.Drawing.Color.Transparent;
            this.rdnImperial.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rdnImperial.ForeColor = System.Drawing.Color.FromArgb(((int)(((byte)(21)))), ((int)(((byte)(87)))), ((int)(((byte)(138)))));
            this.rdnImperial.Location = new System.Drawing.Point(6, 18);
            this.rdnImperial.Margin = new System.Windows.Forms.Padding(2);
            this.rdnImperial.Name = "rdnImperial";
            this.rdnImperial.Size = new System.Drawing.Size(119, 19);
            this.rdnImperial.TabIndex = 0;
            this.rdnImperial.TabStop = true;
            this.rdnImperial.Text = "Imperial";
            this.rdnImperial.UseVisualStyleBackColor = true;
            // 
            // btnDrawBeams
            // 
            this.btnDrawBeams.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(21)))), ((int)(((byte)(87)))), ((int)(((byte)(138)))));
            this.btnDrawBeams.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnDrawBeams.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnDrawBeams.ForeColor = System.Drawing.Color.White;
            this.btnDrawBeams.Location = new System.Drawing.Point(9, 124);
            this.btnDrawBeams.Margin = new System.Windows.Forms.Padding(2);
            this.btnDrawBeams.Name = "btnDrawBeams";
            this.btnDrawBeams.Size = new System.Drawing.Size(221, 29);
            this.btnDrawBeams.TabIndex = 0;
            this.btnDrawBeams.Text = "Draw Beams";
            this.btnDrawBeams.UseVisualStyleBackColor = false;
            this.btnDrawBeams.Click += new System.EventHandler(this.btnInsertObject_Click);
            // 
            // btnSelectBeams
            // 
            this.btnSelectBeams.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(21)))), ((int)(((byte)(87)))), ((int)(((byte)(138)))));
            this.btnSelectBeams.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnSelectBeams.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnSelectBeams.ForeColor = System.Drawing.Color.White;
            this.btnSelectBeams.Location = new System.Drawing.Point(9, 157);
            this.btnSelectBeams.Margin = new System.Windows.Forms.Padding(2);
            this.btnSelectBeams.Name = "btnSelectBeams";
            this.btnSelectBeams.Size = new System.Drawing.Size(221, 29);
            this.btnSelectBeams.TabIndex = 0;
            this.btnSelectBeams.Text = "Select Beams";
            this.btnSelectBeams.UseVisualStyleBackColor = false;
            this.btnSelectBeams.Click += new System.EventHandler(this.btnInsertObject_Click);
            // 
            // btnDrawColumn
            // 
            this.btnDrawColumn.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(21)))), ((int)(((byte)(87)))), ((int)(((byte)(138)))));
            this.btnDrawColumn.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnDrawColumn.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnDrawColumn.ForeColor = System.Drawing.Color.White;
            this.btnDrawColumn.Location = new System.Drawing.Point(9, 190);
            this.btnDrawColumn.Margin = new System.Windows.Forms.Padding(2);
            this.btnDrawColumn.Name = "btnDrawColumn";
            this.btnDrawColumn.Size = new System.Drawing.Size(221, 29);
            this.btnDrawColumn.TabIndex = 0;
            this.btnDrawColumn.Text = "Draw Column";
            this.btnDrawColumn.UseVisualStyleBackColor = false;
            this.btnDrawColumn.Click += new System.EventHandler(this.btnInsertObject_Click);
            // 
            // btnSelectColumn
            // 
            this.btnSelectColumn.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(21)))), ((int)(((byte)(87)))), ((int)(((byte)(138)))));
            this.btnSelectColumn.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnSelectColumn.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnSelectColumn.ForeColor = System.Drawing.Color.White;
            this.btnSelectColumn.Location = new System.Drawing.Point(9, 223);
            this.btnSelectColumn.Margin = new System.Windows.Forms.Padding(2);
            this.btnSelectColumn.Name = "btnSelectColumn";
            this.btnSelectColumn.Size = new System.Drawing.Size(221, 29);
            this.btnSelectColumn.TabIndex = 0;
            this.btnSelectColumn.Text = "Select Column";
            this.btnSelectColumn.UseVisualStyleBackColor = false;
            this.btnSelectColumn.Click += new System.EventHandler(this.btnInsertObject_Click);
            // 
            // btnSelectObjects
            // 
            this.btnSelectObjects.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(21)))), ((int)(((byte)(87)))), ((int)(((byte)(138)))));
            this.btnSelectObjects.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnSelectObjects.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnSelectObjects.ForeColor = System.Drawing.Color.White;
            this.btnSelectObjects.Location = new System.Drawing.Point(9, 256);
            this.btnSelectObjects.Margin = new System.Windows.Forms.Padding(2);
            this.btnSelectObjects.Name = "btnSelectObjects";
            this.btnSelectObjects.Size = new System.Drawing.Size(221, 29);
            this.btnSelectObjects.TabIndex = 8;
            this.btnSelectObjects.Text = "Draw Objects";
            this.btnSelectObjects.UseVisualStyleBackColor = false;
            this.btnSelectObjects.Click += new System.EventHandler(this.btnSelectObjects_Click);
            // 
            // DefineLayoutForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.WhiteSmoke;
            this.ClientSize = new System.Drawing.Size(238, 291);
            this.Controls.Add(this.btnSelectObjects);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.btnSelectColumn);
            this.Controls.Add(this.btnDrawColumn);
            this.Controls.Add(this.btnSelectBeams);
            this.Controls.Add(this.btnDrawBeams);
            this.Controls.Add(this.btnWallsAndSoffit);
            this.ForeColor = System.Drawing.Color.White;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.Margin = new System.Windows.Forms.Padding(2);
            this.MaximizeBox = false;
            this.Name = "DefineLayoutForm";
            this.Text = "Define Layout";
            this.Load += new System.EventHandler(this.RoomInputsForm_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.SprinklerLayoutForm_KeyDown);
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.Button btnWallsAndSoffit;
        private System.Windows.Forms.RadioButton rdnImperial;
        private System.Windows.Forms.RadioButton rdnMetric;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.ComboBox LineWeightCombo;
        private System.Windows.Forms.Button btnDrawBeams;
        private System.Windows.Forms.Button btnSelectBeams;
        private System.Windows.Forms.Button btnDrawColumn;
        private System.Windows.Forms.Button btnSelectColumn;
        private System.Windows.Forms.CheckBox chBoxUseLineweight;
        private System.Windows.Forms.Button btnSelectObjects;
    }
}
