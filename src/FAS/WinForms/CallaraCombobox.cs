/*
 * Draws a one-pixel border in a settable color after the base control paints, plus a vertical
 * divider left of the drop-down button.
 */
using System.Drawing;
using System.Windows.Forms;

namespace FAS.WinForms
{
    public class CallaraCombobox : ComboBox
    {


        private int buttonWidth = SystemInformation.HorizontalScrollBarArrowWidth;

        public Color BorderColor
        {
            get { return borderColor; }
            set
            {
                borderColor = value;
                // Invalidate triggers a repaint, so the new color shows at once.
                this.Invalidate();
            }
        }

        private Color borderColor = ColorTranslator.FromHtml("#6843C1");

        protected override void WndProc(ref Message m)
        {
            base.WndProc(ref m);
            // Drawing after base.WndProc keeps the border on top of the native paint; Simple style
            // is skipped.
            if (m.Msg == WM_PAINT && DropDownStyle != ComboBoxStyle.Simple)
            {
                using (var g = Graphics.FromHwnd(this.Handle))
                {
                    using (var pen = new Pen(BorderColor))
                    {
                        g.DrawRectangle(pen, 0, 0, Width - 1, Height - 1);

                        // With Popup style, the divider shifts one pixel left: Width 120 with a
                        // 17-pixel arrow puts it at x=102.
                        var inset = (this.FlatStyle == FlatStyle.Popup ? 1 : 0);
                        g.DrawLine(pen, Width - buttonWidth - inset, 0, Width - buttonWidth - inset, Height);
                    }
                }
            }

        }

        private const int WM_PAINT = 0xF;
    }
}
