/*
 * A TextBox with a small green "+" button docked on its right. Clicking the button opens
 * SimpleTagSelector on OperationsForm.TagList and puts the chosen tag's FullName in the box, or
 * clears the box when no tag is chosen.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace MeldeNor.Engine.ManualOperation
{
    internal class TagTextBox : TextBox
    {
        [DllImport("user32.dll")]
        private static extern IntPtr SendMessage(IntPtr hWnd, int msg, IntPtr wp, IntPtr lp);

        public TagTextBox()
        {
            // The initializer assigns in order, so Width 24 and Height replace the values given by
            // Size.
            var btn = new Button
            {
                Size = new Size(25, this.ClientSize.Height + 2),
                Dock = DockStyle.Right,
                Cursor = Cursors.Default,
                BackColor = Color.LightGreen,
                Width = 24,
                Text = "+",
                Height = this.Height - 2
            };

            btn.Click += ((object sender, EventArgs args) =>
             {
                 // The Click handler already runs on the UI thread, so Invoke runs the delegate
                 // right away, and the dialog blocks until it closes.
                 btn.Invoke(new Action(() =>
                 {
                     // The ?. makes Text null when no tag is picked, which leaves the box empty.
                     Text = SimpleTagSelector.GetSelected(OperationsForm.TagList)?.FullName;
                 }));
             });


            this.Controls.Add(btn);

            // Send EM_SETMARGINS to prevent text from disappearing underneath the button
            SendMessage(this.Handle, 0xd3, (IntPtr)2, (IntPtr)(btn.Width << 16));
        }
    }
}
