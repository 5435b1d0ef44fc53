using System.Drawing;
using System.Windows.Forms;

namespace NorbeDor;

/// <summary>
/// A message box in the library's own look: a message, a caption and OK.
/// </summary>
public class CustomMessageBoxForm : Form
{
    private readonly string message;
    private Label messageLabel;
    private Button okButton;

    private CustomMessageBoxForm(string message, string caption)
    {
        this.message = message;
        InitializeComponent();
        Text = caption;
    }

    public static DialogResult Show(string message, string caption)
    {
        using var form = new CustomMessageBoxForm(message, caption);
        return form.ShowDialog();
    }

    private void InitializeComponent()
    {
        messageLabel = new Label { Name = "messageLabel", Location = new Point(12, 12), Size = new Size(300, 40), Text = message };
        okButton = new Button { Name = "okButton", Text = "OK", Location = new Point(237, 60), Size = new Size(75, 23), DialogResult = DialogResult.OK };
        ClientSize = new Size(324, 95);
        Controls.AddRange([messageLabel, okButton]);
        AcceptButton = okButton;
        FormBorderStyle = FormBorderStyle.FixedDialog;
        MaximizeBox = false;
        MinimizeBox = false;
        Name = "CustomMessageBoxForm";
        StartPosition = FormStartPosition.CenterScreen;
    }
}
