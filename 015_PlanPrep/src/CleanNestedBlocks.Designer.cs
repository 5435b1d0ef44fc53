namespace PlanPrep
{
    partial class CleanNestedBlocks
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
            this.checkedListBox1 = new System.Windows.Forms.CheckedListBox();
            this.picBoxBlockImage = new System.Windows.Forms.PictureBox();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.buttHide = new System.Windows.Forms.Button();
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
            this.groupBox1.ForeColor = System.Drawing.Color.White;
            this.groupBox1.Location = new System.Drawing.Point(322, 8);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Size = new System.Drawing.Size(217, 159);
            this.groupBox1.TabIndex = 1;
            this.groupBox1.TabStop = false;
            this.groupBox1.Text = "Preview";
            // 
            // buttHide
            // 
            this.buttHide.BackColor = System.Drawing.Color.SteelBlue;
            this.buttHide.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.buttHide.ForeColor = System.Drawing.Color.White;
            this.buttHide.Location = new System.Drawing.Point(435, 181);
            this.buttHide.Name = "buttHide";
            this.buttHide.Size = new System.Drawing.Size(104, 31);
            this.buttHide.TabIndex = 2;
            this.buttHide.Text = "Hide Blocks";
            this.buttHide.UseVisualStyleBackColor = false;
            this.buttHide.Click += new System.EventHandler(this.buttHide_Click);
            // 
            // CleanNestedBlocks
            // 
            this.BackColor = System.Drawing.Color.FromArgb(21, 87, 138);
            this.ClientSize = new System.Drawing.Size(554, 232);
            this.Controls.Add(this.buttHide);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.checkedListBox1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.Name = "CleanNestedBlocks";
            this.Text = "Clean Nested Blocks";
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.CleanNestedBlocks_KeyDown);
            ((System.ComponentModel.ISupportInitialize)(this.picBoxBlockImage)).EndInit();
            this.groupBox1.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.CheckedListBox checkedListBox1;
        private System.Windows.Forms.PictureBox picBoxBlockImage;
        private System.Windows.Forms.GroupBox groupBox1;
        private System.Windows.Forms.Button buttHide;
    }
}
