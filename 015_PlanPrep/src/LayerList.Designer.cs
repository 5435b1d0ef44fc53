namespace PlanPrep
{
    partial class LayerList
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
            this.listBoxLayers = new System.Windows.Forms.ListBox();
            this.buttDone = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // listBoxLayers
            // 
            this.listBoxLayers.Location = new System.Drawing.Point(12, 12);
            this.listBoxLayers.Name = "listBoxLayers";
            this.listBoxLayers.Size = new System.Drawing.Size(220, 199);
            this.listBoxLayers.TabIndex = 0;
            // 
            // buttDone
            // 
            this.buttDone.BackColor = System.Drawing.Color.SteelBlue;
            this.buttDone.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.buttDone.ForeColor = System.Drawing.Color.White;
            this.buttDone.Location = new System.Drawing.Point(157, 220);
            this.buttDone.Name = "buttDone";
            this.buttDone.Size = new System.Drawing.Size(75, 23);
            this.buttDone.TabIndex = 1;
            this.buttDone.Text = "Done";
            this.buttDone.UseVisualStyleBackColor = false;
            this.buttDone.Click += new System.EventHandler(this.buttDone_Click);
            // 
            // LayerList
            // 
            this.BackColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.ClientSize = new System.Drawing.Size(244, 252);
            this.Controls.Add(this.buttDone);
            this.Controls.Add(this.listBoxLayers);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.Name = "LayerList";
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.LayerList_KeyDown);
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.ListBox listBoxLayers;
        private System.Windows.Forms.Button buttDone;
    }
}
