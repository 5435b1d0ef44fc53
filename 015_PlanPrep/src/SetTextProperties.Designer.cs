namespace PlanPrep
{
    partial class SetTextProperties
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
            this.labelStyle = new System.Windows.Forms.Label();
            this.cBoxStyle = new System.Windows.Forms.ComboBox();
            this.labelLayer = new System.Windows.Forms.Label();
            this.cBoxLayer = new System.Windows.Forms.ComboBox();
            this.labelHeight = new System.Windows.Forms.Label();
            this.textHeight = new System.Windows.Forms.TextBox();
            this.buttOK = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // labelStyle
            // 
            this.labelStyle.ForeColor = System.Drawing.Color.White;
            this.labelStyle.Location = new System.Drawing.Point(12, 15);
            this.labelStyle.Name = "labelStyle";
            this.labelStyle.Size = new System.Drawing.Size(80, 16);
            this.labelStyle.Text = "Text style:";
            // 
            // cBoxStyle
            // 
            this.cBoxStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cBoxStyle.Location = new System.Drawing.Point(98, 12);
            this.cBoxStyle.Name = "cBoxStyle";
            this.cBoxStyle.Size = new System.Drawing.Size(160, 21);
            this.cBoxStyle.TabIndex = 0;
            // 
            // labelLayer
            // 
            this.labelLayer.ForeColor = System.Drawing.Color.White;
            this.labelLayer.Location = new System.Drawing.Point(12, 45);
            this.labelLayer.Name = "labelLayer";
            this.labelLayer.Size = new System.Drawing.Size(80, 16);
            this.labelLayer.Text = "Layer:";
            // 
            // cBoxLayer
            // 
            this.cBoxLayer.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cBoxLayer.Location = new System.Drawing.Point(98, 42);
            this.cBoxLayer.Name = "cBoxLayer";
            this.cBoxLayer.Size = new System.Drawing.Size(160, 21);
            this.cBoxLayer.TabIndex = 1;
            // 
            // labelHeight
            // 
            this.labelHeight.ForeColor = System.Drawing.Color.White;
            this.labelHeight.Location = new System.Drawing.Point(12, 75);
            this.labelHeight.Name = "labelHeight";
            this.labelHeight.Size = new System.Drawing.Size(80, 16);
            this.labelHeight.Text = "Text height:";
            // 
            // textHeight
            // 
            this.textHeight.Location = new System.Drawing.Point(98, 72);
            this.textHeight.Name = "textHeight";
            this.textHeight.Size = new System.Drawing.Size(160, 20);
            this.textHeight.TabIndex = 2;
            // 
            // buttOK
            // 
            this.buttOK.Location = new System.Drawing.Point(183, 104);
            this.buttOK.Name = "buttOK";
            this.buttOK.Size = new System.Drawing.Size(75, 23);
            this.buttOK.TabIndex = 3;
            this.buttOK.Text = "OK";
            this.buttOK.Click += new System.EventHandler(this.buttOK_Click);
            // 
            // SetTextProperties
            // 
            this.AcceptButton = this.buttOK;
            this.BackColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.ClientSize = new System.Drawing.Size(270, 139);
            this.Controls.Add(this.labelStyle);
            this.Controls.Add(this.cBoxStyle);
            this.Controls.Add(this.labelLayer);
            this.Controls.Add(this.cBoxLayer);
            this.Controls.Add(this.labelHeight);
            this.Controls.Add(this.textHeight);
            this.Controls.Add(this.buttOK);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.Name = "SetTextProperties";
            this.Text = "Text Properties";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Label labelStyle;
        private System.Windows.Forms.ComboBox cBoxStyle;
        private System.Windows.Forms.Label labelLayer;
        private System.Windows.Forms.ComboBox cBoxLayer;
        private System.Windows.Forms.Label labelHeight;
        private System.Windows.Forms.TextBox textHeight;
        private System.Windows.Forms.Button buttOK;
    }
}
