using System.Drawing;
using System.Windows.Forms;

namespace NorbeDor.LICENSE;

/// <summary>
/// Tells the user how to license the sprinkler module on this machine.
/// </summary>
public class InstallerForm : Form
{
    private Label messageLabel;
    private Button closeButton;

    public InstallerForm()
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
            Text = "The BRAVOTRA Sprinkler Module is not licensed on this machine. Ask your supplier for a licence, install it with the licence manager, then run BRAVOTRAActivate.",
        };
        closeButton = new Button { Name = "closeButton", Text = "Close", Location = new Point(297, 80), Size = new Size(75, 23), DialogResult = DialogResult.Cancel };
        ClientSize = new Size(384, 115);
        Controls.AddRange([messageLabel, closeButton]);
        AcceptButton = closeButton;
        CancelButton = closeButton;
        FormBorderStyle = FormBorderStyle.FixedDialog;
        MaximizeBox = false;
        MinimizeBox = false;
        Name = "InstallerForm";
        StartPosition = FormStartPosition.CenterScreen;
        Text = "BRAVOTRA Sprinkler Module Activation";
    }
}
