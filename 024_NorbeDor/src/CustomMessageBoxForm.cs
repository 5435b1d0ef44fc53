using System.Drawing;
using System.Windows.Forms;

namespace NorbeDor;

/// <summary>
/// A message box in the library's own look: a message, a caption and one button. The library's other
/// message forms (update, licence response, installer) are this form with their own text.
/// </summary>
public class CustomMessageBoxForm : Form
{
    protected CustomMessageBoxForm(string message, string caption, string buttonName = "okButton", string buttonText = "OK", DialogResult result = DialogResult.OK)
    {
        var messageLabel = new Label { Name = "messageLabel", Location = new Point(12, 12), Size = new Size(360, 60), Text = message };
        var button = new Button { Name = buttonName, Text = buttonText, Location = new Point(297, 80), Size = new Size(75, 23), DialogResult = result };
        ClientSize = new Size(384, 115);
        Controls.AddRange([messageLabel, button]);
        AcceptButton = button;
        if (result == DialogResult.Cancel) CancelButton = button;
        FormBorderStyle = FormBorderStyle.FixedDialog;
        MaximizeBox = false;
        MinimizeBox = false;
        Name = GetType().Name;
        StartPosition = FormStartPosition.CenterScreen;
        Text = caption;
    }

    public static DialogResult Show(string message, string caption)
    {
        using var form = new CustomMessageBoxForm(message, caption);
        return form.ShowDialog();
    }
}
