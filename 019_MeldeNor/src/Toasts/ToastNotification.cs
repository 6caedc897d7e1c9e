/*
 * A borderless, topmost window that shows without taking focus. It has a coloured bar for its type
 * beside its message. Clicking the message and the close timer's tick both go through
 * ToastManager.RemoveToast, which closes the toast and re-stacks the others. SetType colours the
 * bar and stops or starts the timer. OnShown starts the timer, so the display time counts from
 * when the toast appears.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace MeldeNor.Toasts
{
    /// <summary>
    /// A small borderless window with a coloured bar for its type and a message, shown by ToastManager in
    /// the bottom-right corner of its owner's screen. A Video toast stays until it is removed or changes
    /// type; every other toast closes itself after DisplayTime.
    /// </summary>
    public class ToastNotification : Form
    {
        /// <summary>
        /// Read once per toast into the timer interval, so a change affects only toasts made
        /// afterwards.
        /// </summary>
        public static TimeSpan DisplayTime { get; set; } = TimeSpan.FromSeconds(5);

        private readonly Label messageLabel;
        private readonly Panel typeBar;
        private readonly Timer closeTimer;
        private NotificationType iconType = NotificationType.Bland;

        public ToastNotification(Control owner, string message)
        {
            OwnerControl = owner;
            FormBorderStyle = FormBorderStyle.None;
            ShowInTaskbar = false;
            TopMost = true;
            StartPosition = FormStartPosition.Manual;
            BackColor = Color.FromArgb(45, 45, 48);
            Size = new Size(320, 64);

            typeBar = new Panel { Dock = DockStyle.Left, Width = 8 };
            messageLabel = new Label
            {
                Dock = DockStyle.Fill,
                ForeColor = Color.White,
                Font = new Font("Segoe UI", 11f),
                TextAlign = ContentAlignment.MiddleLeft,
                Padding = new Padding(10, 0, 0, 0)
            };
            Controls.Add(messageLabel);
            // The label is added before the left-docked bar, so the bar takes its strip and the
            // label fills the rest.
            Controls.Add(typeBar);
            messageLabel.Click += (s, e) => ToastManager.RemoveToast(this);

            closeTimer = new Timer { Interval = (int)DisplayTime.TotalMilliseconds };
            closeTimer.Tick += (s, e) => ToastManager.RemoveToast(this);

            Message = message;
            // Runs before the form is visible, so it only colours the bar; the timer starts in
            // OnShown.
            SetType(NotificationType.Bland);
        }

        public Control OwnerControl { get; }

        public string Message
        {
            get => messageLabel.Text;
            set => messageLabel.Text = value;
        }

        public NotificationType IconType
        {
            get => iconType;
            set => SetType(value);
        }

        public void SetType(NotificationType type)
        {
            iconType = type;
            switch (type)
            {
                case NotificationType.Informative: typeBar.BackColor = Color.FromArgb(52, 152, 219); break;
                case NotificationType.Warning: typeBar.BackColor = Color.FromArgb(230, 126, 34); break;
                case NotificationType.Video: typeBar.BackColor = Color.FromArgb(231, 76, 60); break;
                default: typeBar.BackColor = Color.Gray; break;
            }
            // Stopping the timer is what keeps a Video toast open. Changing a visible toast to any
            // other type starts the countdown.
            if (type == NotificationType.Video) closeTimer.Stop();
            else if (Visible) closeTimer.Start();
        }

        /// <summary>
        /// Keeps keyboard focus in the window the user is working in.
        /// </summary>
        protected override bool ShowWithoutActivation => true;

        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);
            if (iconType != NotificationType.Video) closeTimer.Start();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing) closeTimer.Dispose();
            base.Dispose(disposing);
        }
    }
}
