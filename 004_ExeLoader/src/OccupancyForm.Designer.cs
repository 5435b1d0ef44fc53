namespace ExeLoader
{
    partial class OccupancyForm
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(OccupancyForm));
            this.panelListBox = new System.Windows.Forms.Panel();
            this.pictureBox1 = new System.Windows.Forms.PictureBox();
            this.grBoxSprinklerOrientation = new System.Windows.Forms.GroupBox();
            this.rdButtSidewall = new System.Windows.Forms.RadioButton();
            this.rdButtUpright = new System.Windows.Forms.RadioButton();
            this.standarGrBox = new System.Windows.Forms.GroupBox();
            this.rdButtNFPA13D = new System.Windows.Forms.RadioButton();
            this.rdButtNFPA13R = new System.Windows.Forms.RadioButton();
            this.rdButtonNFPA13 = new System.Windows.Forms.RadioButton();
            this.lblEdition = new System.Windows.Forms.Label();
            this.occupancyCheckedLBox = new System.Windows.Forms.CheckedListBox();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.panel1 = new System.Windows.Forms.Panel();
            this.firstMessageLabel = new System.Windows.Forms.Label();
            this.panelListBox.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).BeginInit();
            this.grBoxSprinklerOrientation.SuspendLayout();
            this.standarGrBox.SuspendLayout();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelListBox
            // 
            this.panelListBox.BackColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.panelListBox.Controls.Add(this.pictureBox1);
            this.panelListBox.Controls.Add(this.grBoxSprinklerOrientation);
            this.panelListBox.Controls.Add(this.standarGrBox);
            this.panelListBox.Controls.Add(this.occupancyCheckedLBox);
            this.panelListBox.Dock = System.Windows.Forms.DockStyle.Left;
            this.panelListBox.Location = new System.Drawing.Point(0, 0);
            this.panelListBox.Name = "panelListBox";
            this.panelListBox.Size = new System.Drawing.Size(320, 751);
            this.panelListBox.TabIndex = 0;
            // 
            // pictureBox1
            // 
            this.pictureBox1.Location = new System.Drawing.Point(44, 618);
            this.pictureBox1.Name = "pictureBox1";
            this.pictureBox1.Size = new System.Drawing.Size(242, 121);
            this.pictureBox1.TabIndex = 4;
            this.pictureBox1.TabStop = false;
            // 
            // grBoxSprinklerOrientation
            // 
            this.grBoxSprinklerOrientation.BackColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.grBoxSprinklerOrientation.Controls.Add(this.rdButtSidewall);
            this.grBoxSprinklerOrientation.Controls.Add(this.rdButtUpright);
            this.grBoxSprinklerOrientation.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.grBoxSprinklerOrientation.ForeColor = System.Drawing.Color.White;
            this.grBoxSprinklerOrientation.Location = new System.Drawing.Point(9, 508);
            this.grBoxSprinklerOrientation.Name = "grBoxSprinklerOrientation";
            this.grBoxSprinklerOrientation.Size = new System.Drawing.Size(305, 104);
            this.grBoxSprinklerOrientation.TabIndex = 3;
            this.grBoxSprinklerOrientation.TabStop = false;
            this.grBoxSprinklerOrientation.Text = "Sprinkler Orientation";
            this.grBoxSprinklerOrientation.Enter += new System.EventHandler(this.grBoxSprinklerOrientation_Enter);
            // 
            // rdButtSidewall
            // 
            this.rdButtSidewall.AutoSize = true;
            this.rdButtSidewall.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rdButtSidewall.ForeColor = System.Drawing.Color.White;
            this.rdButtSidewall.Location = new System.Drawing.Point(15, 65);
            this.rdButtSidewall.Name = "rdButtSidewall";
            this.rdButtSidewall.Size = new System.Drawing.Size(72, 19);
            this.rdButtSidewall.TabIndex = 1;
            this.rdButtSidewall.TabStop = true;
            this.rdButtSidewall.Text = "Sidewall";
            this.rdButtSidewall.UseVisualStyleBackColor = true;
            // 
            // rdButtUpright
            // 
            this.rdButtUpright.AutoSize = true;
            this.rdButtUpright.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rdButtUpright.ForeColor = System.Drawing.Color.White;
            this.rdButtUpright.Location = new System.Drawing.Point(15, 30);
            this.rdButtUpright.Name = "rdButtUpright";
            this.rdButtUpright.Size = new System.Drawing.Size(120, 19);
            this.rdButtUpright.TabIndex = 0;
            this.rdButtUpright.TabStop = true;
            this.rdButtUpright.Text = "Upright / Pendent";
            this.rdButtUpright.UseVisualStyleBackColor = true;
            this.rdButtUpright.CheckedChanged += new System.EventHandler(this.rdButtUpright_CheckedChanged);
            // 
            // standarGrBox
            // 
            this.standarGrBox.BackColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.standarGrBox.Controls.Add(this.rdButtNFPA13D);
            this.standarGrBox.Controls.Add(this.rdButtNFPA13R);
            this.standarGrBox.Controls.Add(this.rdButtonNFPA13);
            this.standarGrBox.Controls.Add(this.lblEdition);
            this.standarGrBox.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
            this.standarGrBox.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.standarGrBox.ForeColor = System.Drawing.Color.White;
            this.standarGrBox.Location = new System.Drawing.Point(9, 24);
            this.standarGrBox.Name = "standarGrBox";
            this.standarGrBox.Size = new System.Drawing.Size(305, 153);
            this.standarGrBox.TabIndex = 2;
            this.standarGrBox.TabStop = false;
            this.standarGrBox.Text = "Standard";
            // 
            // rdButtNFPA13D
            // 
            this.rdButtNFPA13D.AutoSize = true;
            this.rdButtNFPA13D.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rdButtNFPA13D.ForeColor = System.Drawing.Color.White;
            this.rdButtNFPA13D.Location = new System.Drawing.Point(13, 84);
            this.rdButtNFPA13D.Name = "rdButtNFPA13D";
            this.rdButtNFPA13D.Size = new System.Drawing.Size(85, 20);
            this.rdButtNFPA13D.TabIndex = 5;
            this.rdButtNFPA13D.TabStop = true;
            this.rdButtNFPA13D.Text = "NFPA 13D";
            this.rdButtNFPA13D.UseVisualStyleBackColor = true;
            this.rdButtNFPA13D.CheckedChanged += new System.EventHandler(this.RdButtStandard_CheckedChanged);
            // 
            // rdButtNFPA13R
            // 
            this.rdButtNFPA13R.AutoSize = true;
            this.rdButtNFPA13R.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rdButtNFPA13R.ForeColor = System.Drawing.Color.White;
            this.rdButtNFPA13R.Location = new System.Drawing.Point(13, 55);
            this.rdButtNFPA13R.Name = "rdButtNFPA13R";
            this.rdButtNFPA13R.Size = new System.Drawing.Size(85, 20);
            this.rdButtNFPA13R.TabIndex = 4;
            this.rdButtNFPA13R.TabStop = true;
            this.rdButtNFPA13R.Text = "NFPA 13R";
            this.rdButtNFPA13R.UseVisualStyleBackColor = true;
            this.rdButtNFPA13R.CheckedChanged += new System.EventHandler(this.RdButtStandard_CheckedChanged);
            // 
            // rdButtonNFPA13
            // 
            this.rdButtonNFPA13.AutoSize = true;
            this.rdButtonNFPA13.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.rdButtonNFPA13.ForeColor = System.Drawing.Color.White;
            this.rdButtonNFPA13.Location = new System.Drawing.Point(13, 26);
            this.rdButtonNFPA13.Name = "rdButtonNFPA13";
            this.rdButtonNFPA13.Size = new System.Drawing.Size(76, 20);
            this.rdButtonNFPA13.TabIndex = 3;
            this.rdButtonNFPA13.TabStop = true;
            this.rdButtonNFPA13.Text = "NFPA 13";
            this.rdButtonNFPA13.UseVisualStyleBackColor = true;
            this.rdButtonNFPA13.CheckedChanged += new System.EventHandler(this.RdButtStandard_CheckedChanged);
            // 
            // lblEdition
            // 
            this.lblEdition.AutoSize = true;
            this.lblEdition.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblEdition.ForeColor = System.Drawing.Color.White;
            this.lblEdition.Location = new System.Drawing.Point(15, 114);
            this.lblEdition.Name = "lblEdition";
            this.lblEdition.Size = new System.Drawing.Size(55, 16);
            this.lblEdition.TabIndex = 1;
            this.lblEdition.Text = "Edition:";
            // 
            // occupancyCheckedLBox
            // 
            this.occupancyCheckedLBox.BackColor = System.Drawing.Color.SteelBlue;
            this.occupancyCheckedLBox.CheckOnClick = true;
            this.occupancyCheckedLBox.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.occupancyCheckedLBox.ForeColor = System.Drawing.Color.White;
            this.occupancyCheckedLBox.FormattingEnabled = true;
            this.occupancyCheckedLBox.HorizontalScrollbar = true;
            this.occupancyCheckedLBox.Location = new System.Drawing.Point(9, 219);
            this.occupancyCheckedLBox.Name = "occupancyCheckedLBox";
            this.occupancyCheckedLBox.Size = new System.Drawing.Size(305, 276);
            this.occupancyCheckedLBox.TabIndex = 0;
            this.occupancyCheckedLBox.ItemCheck += new System.Windows.Forms.ItemCheckEventHandler(this.occupancyCheckedLBox_ItemCheck);
            this.occupancyCheckedLBox.SelectedIndexChanged += new System.EventHandler(this.occupancyCheckedLBox_SelectedIndexChanged);
            // 
            // tabControl1
            // 
            this.tabControl1.Location = new System.Drawing.Point(19, 12);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(1050, 698);
            this.tabControl1.TabIndex = 1;
            this.tabControl1.SelectedIndexChanged += new System.EventHandler(this.tabControl1_SelectedIndexChanged);
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.firstMessageLabel);
            this.panel1.Controls.Add(this.tabControl1);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel1.Location = new System.Drawing.Point(320, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(1092, 751);
            this.panel1.TabIndex = 2;
            this.panel1.Paint += new System.Windows.Forms.PaintEventHandler(this.panel1_Paint);
            // 
            // firstMessageLabel
            // 
            this.firstMessageLabel.AutoSize = true;
            this.firstMessageLabel.Font = new System.Drawing.Font("Arial", 14.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.firstMessageLabel.ForeColor = System.Drawing.Color.White;
            this.firstMessageLabel.Location = new System.Drawing.Point(393, 350);
            this.firstMessageLabel.Name = "firstMessageLabel";
            this.firstMessageLabel.Size = new System.Drawing.Size(302, 22);
            this.firstMessageLabel.TabIndex = 2;
            this.firstMessageLabel.Text = "Please at Least Check One Option";
            this.firstMessageLabel.Visible = false;
            // 
            // OccupancyForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi;
            this.AutoSize = true;
            this.BackColor = System.Drawing.Color.SteelBlue;
            this.ClientSize = new System.Drawing.Size(1412, 751);
            this.Controls.Add(this.panel1);
            this.Controls.Add(this.panelListBox);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.Name = "OccupancyForm";
            this.Text = "Occupancy Requirements ";
            this.Load += new System.EventHandler(this.OccupancyForm_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.OccupancyForm_KeyDown);
            this.panelListBox.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBox1)).EndInit();
            this.grBoxSprinklerOrientation.ResumeLayout(false);
            this.grBoxSprinklerOrientation.PerformLayout();
            this.standarGrBox.ResumeLayout(false);
            this.standarGrBox.PerformLayout();
            this.panel1.ResumeLayout(false);
            this.panel1.PerformLayout();
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.Panel panelListBox;
        private System.Windows.Forms.CheckedListBox occupancyCheckedLBox;
        private System.Windows.Forms.Label lblEdition;
        private System.Windows.Forms.GroupBox standarGrBox;
        private System.Windows.Forms.RadioButton rdButtonNFPA13;
        private System.Windows.Forms.RadioButton rdButtNFPA13R;
        private System.Windows.Forms.RadioButton rdButtNFPA13D;
        private System.Windows.Forms.GroupBox grBoxSprinklerOrientation;
        private System.Windows.Forms.RadioButton rdButtUpright;
        private System.Windows.Forms.RadioButton rdButtSidewall;
        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Label firstMessageLabel;
        private System.Windows.Forms.PictureBox pictureBox1;
    }
}
