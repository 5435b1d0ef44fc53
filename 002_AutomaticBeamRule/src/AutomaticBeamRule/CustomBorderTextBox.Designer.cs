using System;
using System.Drawing;
using System.Windows.Forms;

namespace AutomaticBeamRule
{
    public class CustomBorderTextBox : TextBox
    {
        const int WM_NCPAINT = 0x85;

        [System.Runtime.InteropServices.DllImport("user32.dll")]
        static extern IntPtr GetWindowDC(IntPtr hWnd);

        [System.Runtime.InteropServices.DllImport("user32.dll")]
        static extern int ReleaseDC(IntPtr hWnd, IntPtr hDC);

        protected override void WndProc(ref System.Windows.Forms.Message m)
        {
            base.WndProc(ref m);
            if (m.Msg == WM_NCPAINT)
            {
                IntPtr hdc = GetWindowDC(this.Handle);
                using (var g = Graphics.FromHdc(hdc))
                {
                    Color c = Color.SteelBlue;
                    g.DrawRectangle(new Pen(c), 0, 0, Width - 1, Height - 1);
                }
                ReleaseDC(this.Handle, hdc);
            }
        }
    }
}
