namespace PlanPrep
{
    partial class FillHatchElevationDictionary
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
            this.listCodes = new System.Windows.Forms.ListBox();
            this.labelPattern = new System.Windows.Forms.Label();
            this.cBoxPattern = new System.Windows.Forms.ComboBox();
            this.labelElevation = new System.Windows.Forms.Label();
            this.textElevation = new System.Windows.Forms.TextBox();
            this.buttAdd = new System.Windows.Forms.Button();
            this.buttRemove = new System.Windows.Forms.Button();
            this.buttDone = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // listCodes
            // 
            this.listCodes.Location = new System.Drawing.Point(12, 12);
            this.listCodes.Name = "listCodes";
            this.listCodes.Size = new System.Drawing.Size(220, 160);
            this.listCodes.TabIndex = 0;
            // 
            // labelPattern
            // 
            this.labelPattern.ForeColor = System.Drawing.Color.White;
            this.labelPattern.Location = new System.Drawing.Point(245, 12);
            this.labelPattern.Name = "labelPattern";
            this.labelPattern.Size = new System.Drawing.Size(140, 16);
            this.labelPattern.Text = "Hatch pattern:";
            // 
            // cBoxPattern
            // 
            this.cBoxPattern.Location = new System.Drawing.Point(245, 31);
            this.cBoxPattern.Name = "cBoxPattern";
            this.cBoxPattern.Size = new System.Drawing.Size(140, 21);
            this.cBoxPattern.TabIndex = 1;
            // 
            // labelElevation
            // 
            this.labelElevation.ForeColor = System.Drawing.Color.White;
            this.labelElevation.Location = new System.Drawing.Point(245, 60);
            this.labelElevation.Name = "labelElevation";
            this.labelElevation.Size = new System.Drawing.Size(140, 16);
            this.labelElevation.Text = "Ceiling height:";
            // 
            // textElevation
            // 
            this.textElevation.Location = new System.Drawing.Point(245, 79);
            this.textElevation.Name = "textElevation";
            this.textElevation.Size = new System.Drawing.Size(140, 20);
            this.textElevation.TabIndex = 2;
            // 
            // buttAdd
            // 
            this.buttAdd.Location = new System.Drawing.Point(245, 110);
            this.buttAdd.Name = "buttAdd";
            this.buttAdd.Size = new System.Drawing.Size(66, 23);
            this.buttAdd.TabIndex = 3;
            this.buttAdd.Text = "Set";
            this.buttAdd.Click += new System.EventHandler(this.buttAdd_Click);
            // 
            // buttRemove
            // 
            this.buttRemove.Location = new System.Drawing.Point(319, 110);
            this.buttRemove.Name = "buttRemove";
            this.buttRemove.Size = new System.Drawing.Size(66, 23);
            this.buttRemove.TabIndex = 4;
            this.buttRemove.Text = "Remove";
            this.buttRemove.Click += new System.EventHandler(this.buttRemove_Click);
            // 
            // buttDone
            // 
            this.buttDone.Location = new System.Drawing.Point(310, 149);
            this.buttDone.Name = "buttDone";
            this.buttDone.Size = new System.Drawing.Size(75, 23);
            this.buttDone.TabIndex = 5;
            this.buttDone.Text = "Done";
            this.buttDone.Click += new System.EventHandler(this.buttDone_Click);
            // 
            // FillHatchElevationDictionary
            // 
            this.BackColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.ClientSize = new System.Drawing.Size(397, 184);
            this.Controls.Add(this.listCodes);
            this.Controls.Add(this.labelPattern);
            this.Controls.Add(this.cBoxPattern);
            this.Controls.Add(this.labelElevation);
            this.Controls.Add(this.textElevation);
            this.Controls.Add(this.buttAdd);
            this.Controls.Add(this.buttRemove);
            this.Controls.Add(this.buttDone);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.Name = "FillHatchElevationDictionary";
            this.Text = "Ceiling Heights";
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.FillHatchElevationDictionary_KeyDown);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.ListBox listCodes;
        private System.Windows.Forms.Label labelPattern;
        private System.Windows.Forms.ComboBox cBoxPattern;
        private System.Windows.Forms.Label labelElevation;
        private System.Windows.Forms.TextBox textElevation;
        private System.Windows.Forms.Button buttAdd;
        private System.Windows.Forms.Button buttRemove;
        private System.Windows.Forms.Button buttDone;
    }
}
