using System.Drawing;
using System.Windows.Forms;

namespace NorbeDor.LICENSE;

/// <summary>
/// Tells the user the licence manager's answer: this machine holds no licence for the sprinkler module.
/// </summary>
public class ResponseForm : Form
{
    private Label messageLabel;
    private Button okButton;

    public ResponseForm()
    {
        InitializeComponent();
    }

    private void InitializeComponent()
    {
        messageLabel = new Label
        {
            Name = "messageLabel",
            Location = new Point(12, 12),
            Size = new Size(360, 60),
            Text = "The licence check was refused: this machine holds no licence for the BRAVOTRA Sprinkler Module.",
        };
        okButton = new Button { Name = "okButton", Text = "OK", Location = new Point(297, 80), Size = new Size(75, 23), DialogResult = DialogResult.OK };
        ClientSize = new Size(384, 115);
        Controls.AddRange([messageLabel, okButton]);
        AcceptButton = okButton;
        FormBorderStyle = FormBorderStyle.FixedDialog;
        MaximizeBox = false;
        MinimizeBox = false;
        Name = "ResponseForm";
        StartPosition = FormStartPosition.CenterScreen;
        Text = "License Status";
    }
}
