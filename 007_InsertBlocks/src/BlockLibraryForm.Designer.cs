namespace InsertBlocks
{
    partial class BlockLibraryForm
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
            this.components = new System.ComponentModel.Container();
            this.label1 = new System.Windows.Forms.Label();
            this.btnCategory = new System.Windows.Forms.Button();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.listBlocks = new System.Windows.Forms.ListView();
            this.tableSpec = new System.Windows.Forms.TableLayoutPanel();
            this.btnInsert = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.ForeColor = System.Drawing.Color.White;
            this.label1.Location = new System.Drawing.Point(11, 15);
            this.label1.Name = "label1";
            this.label1.Text = "Category:";
            // 
            // btnCategory
            // 
            this.btnCategory.BackColor = System.Drawing.Color.SteelBlue;
            this.btnCategory.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnCategory.ForeColor = System.Drawing.Color.White;
            this.btnCategory.Location = new System.Drawing.Point(113, 10);
            this.btnCategory.Name = "btnCategory";
            this.btnCategory.Size = new System.Drawing.Size(200, 23);
            this.btnCategory.TabIndex = 0;
            this.btnCategory.Text = "Select Category";
            this.btnCategory.UseVisualStyleBackColor = false;
            this.btnCategory.Click += new System.EventHandler(this.btnCategory_Click);
            // 
            // imageList1
            // 
            this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit;
            this.imageList1.ImageSize = new System.Drawing.Size(48, 48);
            // 
            // listBlocks
            // 
            this.listBlocks.HideSelection = false;
            this.listBlocks.LargeImageList = this.imageList1;
            this.listBlocks.Location = new System.Drawing.Point(12, 42);
            this.listBlocks.MultiSelect = false;
            this.listBlocks.Name = "listBlocks";
            this.listBlocks.Size = new System.Drawing.Size(396, 200);
            this.listBlocks.TabIndex = 1;
            this.listBlocks.View = System.Windows.Forms.View.LargeIcon;
            // 
            // tableSpec
            // 
            this.tableSpec.AutoSize = true;
            this.tableSpec.ColumnCount = 2;
            this.tableSpec.ForeColor = System.Drawing.Color.White;
            this.tableSpec.Location = new System.Drawing.Point(12, 250);
            this.tableSpec.Name = "tableSpec";
            this.tableSpec.TabIndex = 2;
            // 
            // btnInsert
            // 
            this.btnInsert.BackColor = System.Drawing.Color.SteelBlue;
            this.btnInsert.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnInsert.Font = new System.Drawing.Font("Arial", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.btnInsert.ForeColor = System.Drawing.Color.White;
            this.btnInsert.Location = new System.Drawing.Point(333, 425);
            this.btnInsert.Name = "btnInsert";
            this.btnInsert.Size = new System.Drawing.Size(75, 23);
            this.btnInsert.TabIndex = 3;
            this.btnInsert.Text = "Insert";
            this.btnInsert.UseVisualStyleBackColor = false;
            this.btnInsert.Click += new System.EventHandler(this.btnInsert_Click);
            // 
            // BlockLibraryForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(21)))), ((int)(((byte)(87)))), ((int)(((byte)(138)))));
            this.ClientSize = new System.Drawing.Size(420, 460);
            this.Controls.Add(this.btnInsert);
            this.Controls.Add(this.tableSpec);
            this.Controls.Add(this.listBlocks);
            this.Controls.Add(this.btnCategory);
            this.Controls.Add(this.label1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "BlockLibraryForm";
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.BlockLibraryForm_KeyDown);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button btnCategory;
        private System.Windows.Forms.ImageList imageList1;
        private System.Windows.Forms.ListView listBlocks;
        protected System.Windows.Forms.TableLayoutPanel tableSpec;
        protected System.Windows.Forms.Button btnInsert;
    }
}
