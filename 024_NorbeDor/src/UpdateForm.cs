using System.Drawing;
using System.Windows.Forms;

namespace NorbeDor;

/// <summary>
/// Tells the user that a newer version of the sprinkler module is available.
/// </summary>
public class UpdateForm : Form
{
    private Label messageLabel;
    private Button okButton;

    public UpdateForm()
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
            Text = "A new version of the BRAVOTRA Sprinkler Module is available. Ask your supplier for the installer.",
        };
        okButton = new Button { Name = "okButton", Text = "OK", Location = new Point(297, 80), Size = new Size(75, 23), DialogResult = DialogResult.OK };
        ClientSize = new Size(384, 115);
        Controls.AddRange([messageLabel, okButton]);
        AcceptButton = okButton;
        FormBorderStyle = FormBorderStyle.FixedDialog;
        MaximizeBox = false;
        MinimizeBox = false;
        Name = "UpdateForm";
        StartPosition = FormStartPosition.CenterScreen;
        Text = "Check Update";
    }
}
