using System.Windows.Forms;

namespace Design_Assistant
{
    partial class InformationForm
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null) { components.Dispose(); }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(InformationForm));
            mainPanel = new Panel();
            singleButton = new Button();
            SuspendLayout();

            mainPanel.AutoScroll = true;
            mainPanel.BackColor = System.Drawing.Color.DarkGray;
            mainPanel.Location = new System.Drawing.Point(0, 0);
            mainPanel.Name = "mainPanel";
            mainPanel.Size = new System.Drawing.Size(0, 0);
            mainPanel.TabIndex = 0;
            mainPanel.Scroll += new ScrollEventHandler(mainPanel_Scroll);

            singleButton.Location = new System.Drawing.Point(0, 0);
            singleButton.Name = "singleButton";
            singleButton.Size = new System.Drawing.Size(75, 23);
            singleButton.TabIndex = 0;
            singleButton.Visible = false;

            AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            BackColor = System.Drawing.Color.DimGray;
            ClientSize = new System.Drawing.Size(335, 386);
            Controls.Add(singleButton);
            Controls.Add(mainPanel);
            ForeColor = System.Drawing.SystemColors.ControlLight;
            Name = "InformationForm";
            StartPosition = FormStartPosition.CenterScreen;
            Text = "Information Form";
            KeyDown += new System.Windows.Forms.KeyEventHandler(CeilingPocketForm_KeyDown);
            ResumeLayout(false);
        }

        private System.Windows.Forms.Panel mainPanel;
        private System.Windows.Forms.Button singleButton;
    }
}
