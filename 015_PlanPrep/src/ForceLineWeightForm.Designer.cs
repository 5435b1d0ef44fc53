namespace PlanPrep
{
    partial class ForceLineWeightForm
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ForceLineWeightForm));
            this.lwCheckBox = new System.Windows.Forms.CheckBox();
            this.tCheckBox = new System.Windows.Forms.CheckBox();
            this.gwCheckBox = new System.Windows.Forms.CheckBox();
            this.qLabel = new System.Windows.Forms.Label();
            this.doneButton = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // lwCheckBox
            // 
            this.lwCheckBox.AutoSize = true;
            this.lwCheckBox.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lwCheckBox.ForeColor = System.Drawing.Color.White;
            this.lwCheckBox.Location = new System.Drawing.Point(15, 37);
            this.lwCheckBox.Name = "lwCheckBox";
            this.lwCheckBox.Size = new System.Drawing.Size(91, 19);
            this.lwCheckBox.TabIndex = 0;
            this.lwCheckBox.Text = "Line Weight";
            this.lwCheckBox.UseVisualStyleBackColor = true;
            // 
            // tCheckBox
            // 
            this.tCheckBox.AutoSize = true;
            this.tCheckBox.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.tCheckBox.ForeColor = System.Drawing.Color.White;
            this.tCheckBox.Location = new System.Drawing.Point(128, 37);
            this.tCheckBox.Name = "tCheckBox";
            this.tCheckBox.Size = new System.Drawing.Size(83, 19);
            this.tCheckBox.TabIndex = 1;
            this.tCheckBox.Text = "Thickness";
            this.tCheckBox.UseVisualStyleBackColor = true;
            // 
            // gwCheckBox
            // 
            this.gwCheckBox.AutoSize = true;
            this.gwCheckBox.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.gwCheckBox.ForeColor = System.Drawing.Color.White;
            this.gwCheckBox.Location = new System.Drawing.Point(229, 37);
            this.gwCheckBox.Name = "gwCheckBox";
            this.gwCheckBox.Size = new System.Drawing.Size(96, 19);
            this.gwCheckBox.TabIndex = 2;
            this.gwCheckBox.Text = "Global Width";
            this.gwCheckBox.UseVisualStyleBackColor = true;
            // 
            // qLabel
            // 
            this.qLabel.AutoSize = true;
            this.qLabel.Font = new System.Drawing.Font("Arial", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.qLabel.ForeColor = System.Drawing.Color.White;
            this.qLabel.Location = new System.Drawing.Point(12, 9);
            this.qLabel.Name = "qLabel";
            this.qLabel.Size = new System.Drawing.Size(205, 16);
            this.qLabel.TabIndex = 3;
            this.qLabel.Text = "Which items do you want to zero?";
            // 
            // doneButton
            // 
            this.doneButton.BackColor = System.Drawing.Color.SteelBlue;
            this.doneButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.doneButton.Font = new System.Drawing.Font("Arial", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.doneButton.ForeColor = System.Drawing.Color.White;
            this.doneButton.Location = new System.Drawing.Point(291, 63);
            this.doneButton.Name = "doneButton";
            this.doneButton.Size = new System.Drawing.Size(75, 23);
            this.doneButton.TabIndex = 4;
            this.doneButton.Text = "Done";
            this.doneButton.UseVisualStyleBackColor = false;
            this.doneButton.Click += new System.EventHandler(this.doneButton_Click);
            // 
            // selectForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(21)))), ((int)(((byte)(87)))), ((int)(((byte)(138)))));
            this.ClientSize = new System.Drawing.Size(374, 93);
            this.Controls.Add(this.doneButton);
            this.Controls.Add(this.qLabel);
            this.Controls.Add(this.gwCheckBox);
            this.Controls.Add(this.tCheckBox);
            this.Controls.Add(this.lwCheckBox);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.Name = "selectForm";
            this.Text = "Force Lineweight";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.selectForm_FormClosing);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.selectForm_KeyDown);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.CheckBox lwCheckBox;
        private System.Windows.Forms.CheckBox tCheckBox;
        private System.Windows.Forms.CheckBox gwCheckBox;
        private System.Windows.Forms.Label qLabel;
        private System.Windows.Forms.Button doneButton;
    }
}
