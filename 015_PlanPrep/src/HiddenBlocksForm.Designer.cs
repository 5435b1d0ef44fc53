namespace PlanPrep
{
    partial class HiddenBlocksForm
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(HiddenBlocksForm));
            this.checkedListBox1 = new System.Windows.Forms.CheckedListBox();
            this.picBoxBlockImage = new System.Windows.Forms.PictureBox();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.buttShow = new System.Windows.Forms.Button();
            this.buttRemove = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)(this.picBoxBlockImage)).BeginInit();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // checkedListBox1
            // 
            this.checkedListBox1.FormattingEnabled = true;
            this.checkedListBox1.Location = new System.Drawing.Point(7, 13);
            this.checkedListBox1.Name = "checkedListBox1";
            this.checkedListBox1.Size = new System.Drawing.Size(300, 199);
            this.checkedListBox1.TabIndex = 0;
            this.checkedListBox1.SelectedIndexChanged += new System.EventHandler(this.checkedListBox1_SelectedIndexChanged);
            // 
            // picBoxBlockImage
            // 
            this.picBoxBlockImage.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.picBoxBlockImage.Location = new System.Drawing.Point(14, 23);
            this.picBoxBlockImage.Name = "picBoxBlockImage";
            this.picBoxBlockImage.Size = new System.Drawing.Size(188, 119);
            this.picBoxBlockImage.TabIndex = 0;
            this.picBoxBlockImage.TabStop = false;
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.picBoxBlockImage);
            this.groupBox1.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.groupBox1.ForeColor = System.Drawing.Color.White;
            this.groupBox1.Location = new System.Drawing.Point(322, 8);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(217, 159);
            this.groupBox1.TabIndex = 2;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Preview";
            // 
            // buttShow
            // 
            this.buttShow.BackColor = System.Drawing.Color.SteelBlue;
            this.buttShow.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.buttShow.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttShow.ForeColor = System.Drawing.Color.White;
            this.buttShow.Location = new System.Drawing.Point(322, 181);
            this.buttShow.Name = "buttShow";
            this.buttShow.Size = new System.Drawing.Size(104, 31);
            this.buttShow.TabIndex = 3;
            this.buttShow.Text = "Show Block";
            this.buttShow.UseVisualStyleBackColor = false;
            this.buttShow.Click += new System.EventHandler(this.buttShow_Click);
            // 
            // buttRemove
            // 
            this.buttRemove.BackColor = System.Drawing.Color.SteelBlue;
            this.buttRemove.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.buttRemove.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.buttRemove.ForeColor = System.Drawing.Color.White;
            this.buttRemove.Location = new System.Drawing.Point(435, 181);
            this.buttRemove.Name = "buttRemove";
            this.buttRemove.Size = new System.Drawing.Size(104, 31);
            this.buttRemove.TabIndex = 5;
            this.buttRemove.Text = "Remove Block";
            this.buttRemove.UseVisualStyleBackColor = false;
            this.buttRemove.Click += new System.EventHandler(this.buttRemove_Click);
            // 
            // HiddenBlocksForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(21)))), ((int)(((byte)(87)))), ((int)(((byte)(138)))));
            this.ClientSize = new System.Drawing.Size(554, 232);
            this.Controls.Add(this.buttRemove);
            this.Controls.Add(this.buttShow);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.checkedListBox1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.Name = "HiddenBlocksForm";
            this.Text = "Retrieve Hidden Blocks";
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.HiddenBlocksForm_KeyDown);
            ((System.ComponentModel.ISupportInitialize)(this.picBoxBlockImage)).EndInit();
            this.groupBox1.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.CheckedListBox checkedListBox1;
        private System.Windows.Forms.PictureBox picBoxBlockImage;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Button buttShow;
        private System.Windows.Forms.Button buttRemove;
    }
}
