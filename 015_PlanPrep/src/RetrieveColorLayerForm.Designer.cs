namespace PlanPrep
{
    partial class RetrieveColorLayerForm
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RetrieveColorLayerForm));
            this.groupBoxColor = new System.Windows.Forms.GroupBox();
            this.colorPanel = new System.Windows.Forms.Panel();
            this.label1 = new System.Windows.Forms.Label();
            this.checkBoxColor = new System.Windows.Forms.CheckBox();
            this.colorpickerButton = new System.Windows.Forms.Button();
            this.groupBoxLayer = new System.Windows.Forms.GroupBox();
            this.cBoxLayer = new System.Windows.Forms.ComboBox();
            this.checkBoxLayer = new System.Windows.Forms.CheckBox();
            this.label6 = new System.Windows.Forms.Label();
            this.picBoxBlockImage = new System.Windows.Forms.PictureBox();
            this.previewGroupBox = new System.Windows.Forms.GroupBox();
            this.treeView1 = new System.Windows.Forms.TreeView();
            this.buttSelect = new System.Windows.Forms.Button();
            this.buttApply = new System.Windows.Forms.Button();
            this.blockNameGroupBox = new System.Windows.Forms.GroupBox();
            this.groupBoxColor.SuspendLayout();
            this.groupBoxLayer.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picBoxBlockImage)).BeginInit();
            this.previewGroupBox.SuspendLayout();
            this.blockNameGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBoxColor
            // 
            this.groupBoxColor.BackColor = System.Drawing.Color.Transparent;
            this.groupBoxColor.Controls.Add(this.colorPanel);
            this.groupBoxColor.Controls.Add(this.label1);
            this.groupBoxColor.Controls.Add(this.checkBoxColor);
            this.groupBoxColor.Controls.Add(this.colorpickerButton);
            this.groupBoxColor.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBoxColor.ForeColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.groupBoxColor.Location = new System.Drawing.Point(8, 223);
            this.groupBoxColor.Name = "groupBoxColor";
            this.groupBoxColor.Size = new System.Drawing.Size(241, 95);
            this.groupBoxColor.TabIndex = 1;
            this.groupBoxColor.TabStop = false;
            this.groupBoxColor.Text = "Color";
            // 
            // colorPanel
            // 
            this.colorPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.colorPanel.Location = new System.Drawing.Point(105, 23);
            this.colorPanel.Name = "colorPanel";
            this.colorPanel.Size = new System.Drawing.Size(48, 20);
            this.colorPanel.TabIndex = 12;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.ForeColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.label1.Location = new System.Drawing.Point(10, 25);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(89, 16);
            this.label1.TabIndex = 12;
            this.label1.Text = "Select Color:";
            // 
            // checkBoxColor
            // 
            this.checkBoxColor.AutoSize = true;
            this.checkBoxColor.Location = new System.Drawing.Point(10, 56);
            this.checkBoxColor.Name = "checkBoxColor";
            this.checkBoxColor.Size = new System.Drawing.Size(143, 20);
            this.checkBoxColor.TabIndex = 4;
            this.checkBoxColor.Text = "Use previous color";
            this.checkBoxColor.UseVisualStyleBackColor = true;
            this.checkBoxColor.CheckedChanged += new System.EventHandler(this.checkBoxColor_CheckedChanged);
            // 
            // colorpickerButton
            // 
            this.colorpickerButton.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold);
            this.colorpickerButton.ForeColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.colorpickerButton.Location = new System.Drawing.Point(159, 23);
            this.colorpickerButton.Name = "colorpickerButton";
            this.colorpickerButton.Size = new System.Drawing.Size(37, 20);
            this.colorpickerButton.TabIndex = 1;
            this.colorpickerButton.Text = "•••";
            this.colorpickerButton.UseVisualStyleBackColor = true;
            this.colorpickerButton.Click += new System.EventHandler(this.colorpickerButton_Click);
            // 
            // groupBoxLayer
            // 
            this.groupBoxLayer.BackColor = System.Drawing.Color.Transparent;
            this.groupBoxLayer.Controls.Add(this.cBoxLayer);
            this.groupBoxLayer.Controls.Add(this.checkBoxLayer);
            this.groupBoxLayer.Controls.Add(this.label6);
            this.groupBoxLayer.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBoxLayer.ForeColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.groupBoxLayer.Location = new System.Drawing.Point(255, 223);
            this.groupBoxLayer.Name = "groupBoxLayer";
            this.groupBoxLayer.Size = new System.Drawing.Size(227, 95);
            this.groupBoxLayer.TabIndex = 3;
            this.groupBoxLayer.TabStop = false;
            this.groupBoxLayer.Text = "Layer";
            // 
            // cBoxLayer
            // 
            this.cBoxLayer.BackColor = System.Drawing.Color.SteelBlue;
            this.cBoxLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cBoxLayer.DropDownWidth = 110;
            this.cBoxLayer.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.cBoxLayer.Font = new System.Drawing.Font("Arial", 9F);
            this.cBoxLayer.ForeColor = System.Drawing.Color.White;
            this.cBoxLayer.FormattingEnabled = true;
            this.cBoxLayer.Location = new System.Drawing.Point(104, 22);
            this.cBoxLayer.Name = "cBoxLayer";
            this.cBoxLayer.Size = new System.Drawing.Size(112, 23);
            this.cBoxLayer.TabIndex = 11;
            this.cBoxLayer.SelectedIndexChanged += new System.EventHandler(this.cBoxLayer_SelectedIndexChanged);
            // 
            // checkBoxLayer
            // 
            this.checkBoxLayer.AutoSize = true;
            this.checkBoxLayer.Location = new System.Drawing.Point(11, 56);
            this.checkBoxLayer.Name = "checkBoxLayer";
            this.checkBoxLayer.Size = new System.Drawing.Size(143, 20);
            this.checkBoxLayer.TabIndex = 10;
            this.checkBoxLayer.Text = "Use previous layer";
            this.checkBoxLayer.UseVisualStyleBackColor = true;
            this.checkBoxLayer.CheckedChanged += new System.EventHandler(this.checkBoxLayer_CheckedChanged);
            // 
            // label6
            // 
            this.label6.AutoSize = true;
            this.label6.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label6.ForeColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.label6.Location = new System.Drawing.Point(7, 25);
            this.label6.Name = "label6";
            this.label6.Size = new System.Drawing.Size(91, 16);
            this.label6.TabIndex = 0;
            this.label6.Text = "Select Layer:";
            // 
            // picBoxBlockImage
            // 
            this.picBoxBlockImage.BackColor = System.Drawing.Color.FromArgb(33, 40, 48);
            this.picBoxBlockImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom;
            this.picBoxBlockImage.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.picBoxBlockImage.Location = new System.Drawing.Point(11, 23);
            this.picBoxBlockImage.Name = "picBoxBlockImage";
            this.picBoxBlockImage.Size = new System.Drawing.Size(205, 168);
            this.picBoxBlockImage.TabIndex = 0;
            this.picBoxBlockImage.TabStop = false;
            // 
            // previewGroupBox
            // 
            this.previewGroupBox.Controls.Add(this.picBoxBlockImage);
            this.previewGroupBox.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.previewGroupBox.ForeColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.previewGroupBox.Location = new System.Drawing.Point(255, 10);
            this.previewGroupBox.Name = "previewGroupBox";
            this.previewGroupBox.Size = new System.Drawing.Size(227, 210);
            this.previewGroupBox.TabIndex = 5;
            this.previewGroupBox.TabStop = false;
            this.previewGroupBox.Text = "Preview";
            // 
            // treeView1
            // 
            this.treeView1.CheckBoxes = true;
            this.treeView1.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.treeView1.LineColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.treeView1.Location = new System.Drawing.Point(7, 20);
            this.treeView1.Name = "treeView1";
            this.treeView1.Size = new System.Drawing.Size(226, 146);
            this.treeView1.TabIndex = 4;
            this.treeView1.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeView1_AfterSelect);
            // 
            // buttSelect
            // 
            this.buttSelect.BackColor = System.Drawing.Color.SteelBlue;
            this.buttSelect.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.buttSelect.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttSelect.ForeColor = System.Drawing.Color.White;
            this.buttSelect.Location = new System.Drawing.Point(7, 172);
            this.buttSelect.Name = "buttSelect";
            this.buttSelect.Size = new System.Drawing.Size(227, 30);
            this.buttSelect.TabIndex = 6;
            this.buttSelect.Text = "Select Block";
            this.buttSelect.UseVisualStyleBackColor = false;
            this.buttSelect.Click += new System.EventHandler(this.buttSelect_Click);
            // 
            // buttApply
            // 
            this.buttApply.BackColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.buttApply.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.buttApply.Font = new System.Drawing.Font("Arial", 11.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttApply.ForeColor = System.Drawing.SystemColors.Window;
            this.buttApply.Location = new System.Drawing.Point(8, 323);
            this.buttApply.Name = "buttApply";
            this.buttApply.Size = new System.Drawing.Size(474, 32);
            this.buttApply.TabIndex = 7;
            this.buttApply.Text = "Apply";
            this.buttApply.UseVisualStyleBackColor = false;
            this.buttApply.Click += new System.EventHandler(this.buttApply_Click);
            // 
            // blockNameGroupBox
            // 
            this.blockNameGroupBox.Controls.Add(this.treeView1);
            this.blockNameGroupBox.Controls.Add(this.buttSelect);
            this.blockNameGroupBox.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold);
            this.blockNameGroupBox.ForeColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.blockNameGroupBox.Location = new System.Drawing.Point(8, 10);
            this.blockNameGroupBox.Name = "blockNameGroupBox";
            this.blockNameGroupBox.Size = new System.Drawing.Size(241, 210);
            this.blockNameGroupBox.TabIndex = 9;
            this.blockNameGroupBox.TabStop = false;
            this.blockNameGroupBox.Text = "Block Name:";
            // 
            // ColorAndLayerForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(491, 362);
            this.Controls.Add(this.blockNameGroupBox);
            this.Controls.Add(this.buttApply);
            this.Controls.Add(this.previewGroupBox);
            this.Controls.Add(this.groupBoxLayer);
            this.Controls.Add(this.groupBoxColor);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.Name = "ColorAndLayerForm";
            this.Text = "Retrieve Block Color/Layer";
            this.Load += new System.EventHandler(this.Form1_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ColorAndLayerForm_KeyDown);
            this.groupBoxColor.ResumeLayout(false);
            this.groupBoxColor.PerformLayout();
            this.groupBoxLayer.ResumeLayout(false);
            this.groupBoxLayer.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.picBoxBlockImage)).EndInit();
            this.previewGroupBox.ResumeLayout(false);
            this.blockNameGroupBox.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.GroupBox groupBoxColor;
        private System.Windows.Forms.Button colorpickerButton;
        private System.Windows.Forms.GroupBox groupBoxLayer;
        private System.Windows.Forms.Label label6;
        private System.Windows.Forms.CheckBox checkBoxColor;
        private System.Windows.Forms.CheckBox checkBoxLayer;
        private System.Windows.Forms.PictureBox picBoxBlockImage;
        private System.Windows.Forms.GroupBox previewGroupBox;
        private System.Windows.Forms.TreeView treeView1;
        private System.Windows.Forms.Button buttSelect;
        private System.Windows.Forms.Button buttApply;
        private System.Windows.Forms.ComboBox cBoxLayer;
        private System.Windows.Forms.GroupBox blockNameGroupBox;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Panel colorPanel;
    }
}
