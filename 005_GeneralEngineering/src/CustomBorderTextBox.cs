using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

/// <summary>
/// User contol for custom boarder texbox
/// </summary>
public class CustomBorderTextBox : TextBox // Custom user control that inherits from the Textbox
{
    /// <summary>
    /// WM_NCPAINT is sent when the frame outside the client area needs repainting, which is where
    /// the border is drawn.
    /// </summary>
    private const int WM_NCPAINT = 0x85; // Constant declaring the windows message that is for drawing thew none client parts of the form

    [DllImport("user32.dll")]
    private static extern IntPtr GetWindowDC(IntPtr hWnd); // Gets a device context for a given window

    [DllImport("user32.dll")]
    private static extern int ReleaseDC(IntPtr hWnd, IntPtr hDC); // Releases a device context obtained for a window

    protected override void WndProc(ref System.Windows.Forms.Message m)
    {
        // Base painting has to run first, or the default frame would be drawn over the steel blue
        // rectangle.
        base.WndProc(ref m);
        if (m.Msg == WM_NCPAINT) // If we are getting invoked
        {
            // Create device context representing the window
            // Pass to a graphics objct that creates graphics from windows that can be drawn on with onpject like rectangle
            // Clean up when finished to release resources
            IntPtr hdc = GetWindowDC(Handle);
            // GetWindowDC covers the whole window including the non-client frame, so point 0,0 is
            // the outer corner of the border.
            using (Graphics g = Graphics.FromHdc(hdc))
            {
                var colour = Color.SteelBlue; // Declare that we want our borders as steel blue
                // Width - 1 and Height - 1 keep the one-pixel line inside the window, since
                // DrawRectangle covers width + 1 pixels.
                g.DrawRectangle(new Pen(colour), 0, 0, this.Width - 1, this.Height - 1); // draw around the border
            }
            // Every DC taken with GetWindowDC has to be released on the same handle, or device
            // contexts leak on every repaint.
            ReleaseDC(Handle, hdc);
        }
    }
}
