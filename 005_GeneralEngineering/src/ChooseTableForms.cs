/*
 * Lets the user open up to four table windows from one small dialog. The constructor files each
 * supplied table form into one of four slots by its FormName and enables the matching button. Each
 * button's Click handler shows the form in its slot, and closing the dialog closes every filled
 * slot. InitializeComponent creates all buttons disabled, so it has to run before the
 * constructor's switch.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace GeneralEngineering
{
    /// <summary>
    /// A simple form for showing selected table forms.
    /// </summary>
    public class ChooseTableForms : Form
    {
        #region Fields

        /// <summary>
        /// A slot stays null when no table with that name is passed in, and its button then stays
        /// disabled.
        /// </summary>
        private Form sprinklersForm;
        private Form devicesForm;
        private Form pipesForm;
        private Form userblocksForm;

        private System.ComponentModel.IContainer components = null;
        private Label label1;
        private Button sprinklersButton;
        private Button devicesButton;
        private Button blocksButton;
        private Button pipesButton;

        #endregion

        #region Constructor

        /// <summary>
        /// A simple form for showing and exposting selected table forms.
        /// </summary>
        /// <param name="forms">Selected tables to be bisplayed.</param>
        public ChooseTableForms(List<FormTable> forms)
        {
            // Has to come first, because the switch below enables buttons that InitializeComponent
            // creates in a disabled state.
            InitializeComponent(); // Loads the designer part of te form

            foreach (var form in forms) // Check all thier names
            {
                // Names other than these four are ignored; if two tables share a name, the later
                // one replaces the earlier one in the slot.
                switch (form.FormName) // Check that it matches for sprinkles etc and then enable the buttons
                {
                    case "Sprinklers":
                        sprinklersForm = form;
                        sprinklersButton.Enabled = true;
                        break;
                    case "Devices":
                        devicesForm = form;
                        devicesButton.Enabled = true;
                        break;
                    case "Pipes":
                        pipesForm = form;
                        pipesButton.Enabled = true;
                        break;
                    case "Blocks":
                        userblocksForm = form;
                        blocksButton.Enabled = true;
                        break;
                }
            }
        }

        #endregion

        #region Form Event Handlers



        private void ChooseTableForms_Load(object sender, EventArgs e)
        {

        }

        private void sprinklersButton_Click(object sender, EventArgs e)
        {
            // Runs only from an enabled button, and a button is enabled only after its slot has
            // been filled.
            this.sprinklersForm.Show();
        }

        private void devicesButton_Click(object sender, EventArgs e)
        {
            this.devicesForm.Show();
        }

        private void pipesButton_Click(object sender, EventArgs e)
        {
            this.pipesForm.Show();
        }

        private void blocksButton_Click(object sender, EventArgs e)
        {
            this.userblocksForm.Show();
        }

        /// <summary>
        /// Closing the chooser also closes each table window it holds and skips slots that were
        /// never filled.
        /// </summary>
        private void ChooseTableForms_FormClosing(object sender, FormClosingEventArgs e)
        {
            if (this.sprinklersForm != null)
            {
                this.sprinklersForm.Close();
            }
            if (this.devicesForm != null)
            {
                this.devicesForm.Close();
            }
            if (this.pipesForm != null)
            {
                this.pipesForm.Close();
            }
            if (this.userblocksForm != null)
            {
                this.userblocksForm.Close();
            }
        }

        /// <summary>
        /// Escape closes the chooser, which in turn closes its table windows through the
        /// FormClosing handler.
        /// </summary>
        private void ChooseTableForms_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                this.Close();
            }
        }

        #endregion

        #region Designer

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Every button starts disabled with TabStop off, so the constructor alone decides which
        /// ones the user can press.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ChooseTableForms));
            this.label1 = new Label();
            this.sprinklersButton = new Button();
            this.devicesButton = new Button();
            this.blocksButton = new Button();
            this.pipesButton = new Button();
            this.SuspendLayout();
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new Font("Arial", 9F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.label1.ForeColor = Color.White;
            this.label1.Location = new Point(8, 8);
            this.label1.Name = "label1";
            this.label1.Size = new Size(191, 30);
            this.label1.TabIndex = 0;
            this.label1.Text = "Select a table to view it in the form\r\nand export it to Excel:";
            // 
            // sprinklersButton
            // 
            this.sprinklersButton.Enabled = false;
            this.sprinklersButton.Font = new Font("Arial Narrow", 9.75F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.sprinklersButton.Location = new Point(10, 49);
            this.sprinklersButton.Name = "sprinklersButton";
            this.sprinklersButton.Size = new Size(107, 25);
            this.sprinklersButton.TabIndex = 1;
            this.sprinklersButton.TabStop = false;
            this.sprinklersButton.Text = "Sprinklers";
            this.sprinklersButton.UseVisualStyleBackColor = true;
            this.sprinklersButton.Click += new EventHandler(this.sprinklersButton_Click);
            // 
            // devicesButton
            // 
            this.devicesButton.Enabled = false;
            this.devicesButton.Font = new Font("Arial Narrow", 9.75F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.devicesButton.Location = new Point(127, 49);
            this.devicesButton.Name = "devicesButton";
            this.devicesButton.Size = new Size(107, 25);
            this.devicesButton.TabIndex = 2;
            this.devicesButton.TabStop = false;
            this.devicesButton.Text = "Devices";
            this.devicesButton.UseVisualStyleBackColor = true;
            this.devicesButton.Click += new EventHandler(this.devicesButton_Click);
            // 
            // blocksButton
            // 
            this.blocksButton.Enabled = false;
            this.blocksButton.Font = new Font("Arial Narrow", 9.75F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.blocksButton.Location = new Point(127, 77);
            this.blocksButton.Name = "blocksButton";
            this.blocksButton.Size = new Size(107, 25);
            this.blocksButton.TabIndex = 3;
            this.blocksButton.TabStop = false;
            this.blocksButton.Text = "Custom Blocks";
            this.blocksButton.UseVisualStyleBackColor = true;
            this.blocksButton.Click += new EventHandler(this.blocksButton_Click);
            // 
            // pipesButton
            // 
            this.pipesButton.Enabled = false;
            this.pipesButton.Font = new Font("Arial Narrow", 9.75F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(0)));
            this.pipesButton.Location = new Point(10, 77);
            this.pipesButton.Name = "pipesButton";
            this.pipesButton.Size = new Size(107, 25);
            this.pipesButton.TabIndex = 4;
            this.pipesButton.TabStop = false;
            this.pipesButton.Text = "Pipes";
            this.pipesButton.UseVisualStyleBackColor = true;
            this.pipesButton.Click += new EventHandler(this.pipesButton_Click);
            // 
            // ChooseTableForms
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.BackColor = Color.SteelBlue;
            this.ClientSize = new Size(243, 111);
            this.Controls.Add(this.pipesButton);
            this.Controls.Add(this.blocksButton);
            this.Controls.Add(this.devicesButton);
            this.Controls.Add(this.sprinklersButton);
            this.Controls.Add(this.label1);
            this.FormBorderStyle = FormBorderStyle.FixedSingle;
            this.Icon = ((Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.Name = "ChooseTableForms";
            this.Text = "Choose Table";
            this.FormClosing += new FormClosingEventHandler(this.ChooseTableForms_FormClosing);
            this.Load += new EventHandler(this.ChooseTableForms_Load);
            this.KeyDown += new KeyEventHandler(this.ChooseTableForms_KeyDown);
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion
    }
}
