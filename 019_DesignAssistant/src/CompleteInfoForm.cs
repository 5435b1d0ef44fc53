/*
 * Provides a Label and a RichTextBox that do not paint their own background, so the controls
 * behind them show through. Each one sets the Opaque style, turns off optimized double buffering
 * and adds extended style bit 0x20 whenever its window handle is created. The rich text box also
 * reapplies its styles after every text change and scroll.
 */
using System;
using System.Windows.Forms;

namespace Design_Assistant
{
    public class CompleteInfoForm
    {
        public class TransparentLabel : Label
        {
            public TransparentLabel()
            {
                // Opaque keeps the base class from painting a background, and double buffering is
                // off so that no buffered fill hides what lies underneath.
                SetStyle(ControlStyles.Opaque, true);
                SetStyle(ControlStyles.OptimizedDoubleBuffer, false);
            }

            protected override CreateParams CreateParams
            {
                get
                {
                    CreateParams cp = base.CreateParams;
                    cp.ExStyle |= 0x20;
                    return cp;
                }
            }
        }

        public class TransparentRichTextBox : RichTextBox
        {
            public TransparentRichTextBox()
            {
                SetStyle(ControlStyles.Opaque, true);
                SetStyle(ControlStyles.OptimizedDoubleBuffer, false);

                TextChanged += TransparentRichTextBox_TextChanged;
                VScroll += TransparentRichTextBox_TextChanged;
                HScroll += TransparentRichTextBox_TextChanged;
            }

            void TransparentRichTextBox_TextChanged(object sender, EventArgs e)
            {
                ForceRefresh();
            }

            protected override CreateParams CreateParams
            {
                get
                {
                    CreateParams cp = base.CreateParams;
                    cp.ExStyle |= 0x20;
                    return cp;
                }
            }

            public void ForceRefresh()
            {
                UpdateStyles();
            }
        }

    }
}
