/*
 * A TextBox that repaints its outer edge as a one-pixel steel-blue rectangle each time Windows
 * sends it a non-client paint message.
 */
using System;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using System.Drawing;

namespace GardaVik.Objects
{
    public class CustomBorderTextBox : TextBox
    {
        private const int WM_NCPAINT = 0x85;

        [DllImport("user32.dll")]
        static extern IntPtr GetWindowDC(IntPtr hWnd);

        [DllImport("user32.dll")]
        static extern int ReleaseDC(IntPtr hWnd, IntPtr hDC);

        protected override void WndProc(ref Message m)
        {
            // The default handler runs first, so the rectangle is drawn over the standard border
            // instead of being painted over by it.
            base.WndProc(ref m);

            if (m.Msg == WM_NCPAINT)
            {
                IntPtr hdc = GetWindowDC(Handle);
                using (Graphics g = Graphics.FromHdc(hdc))
                {
                    Color borderColor = Color.SteelBlue;
                    g.DrawRectangle(new Pen(borderColor), 0, 0, Width - 1, Height - 1);
                }
                ReleaseDC(Handle, hdc);
            }
        }
    }
}
