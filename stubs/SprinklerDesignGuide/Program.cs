// Stand-in for SprinklerDesignGuide.exe, the sprinkler design guide program that the plug-in's NSDG starts
// from the folder above bin/bundle (the program itself is not in the repository): a plain window under that
// name, open until it is closed or ended.
using System.Windows.Forms;

namespace SprinklerDesignGuide;

public static class Program
{
    [STAThread]
    public static void Main()
    {
        var form = new Form { Text = "Sprinkler Design Guide", Width = 480, Height = 200 };
        form.Controls.Add(new Label { Text = "Sprinkler Design Guide (stand-in)", Dock = DockStyle.Fill, TextAlign = System.Drawing.ContentAlignment.MiddleCenter });
        Application.Run(form);
    }
}
