/*
 * Builds the dialog in code: a coloured header with an icon and title, a description filling the
 * middle, and a button row at the bottom. NowShowForm fills these from its arguments, rebuilds the
 * buttons and returns the ShowDialog result.
 */
using System.Drawing;
using System.Windows.Forms;

namespace BeltadorMessaging
{
    /// <summary>
    /// Buttons a MessageDisplay offers: Okay gives DialogResult.OK, YesNo gives Yes or No.
    /// </summary>
    public enum ButtonType
    {
        Okay,
        YesNo
    }

    public static class Theme
    {
        public enum Themes
        {
            Informative,
            Question,
            Success,
            Caution,
            Error
        }
    }

    /// <summary>
    /// Themed message dialog. The constructors that take a message show it modally at once; DialogResult then
    /// holds the button pressed.
    /// </summary>
    public class MessageDisplay : Form
    {
        private readonly Panel pnlHeader = new Panel();
        private readonly PictureBox picIcon = new PictureBox();
        private readonly Label lblTitle = new Label();
        private readonly Label lblDesc = new Label();
        private readonly FlowLayoutPanel pnlButtons = new FlowLayoutPanel();

        public MessageDisplay()
        {
            InitializeComponent();
        }

        public MessageDisplay(string strTitle, string strDesc, Theme.Themes iTheme, ButtonType bTypes = ButtonType.Okay, Form frmParent = null) : this()
        {
            NowShowForm(strTitle, strDesc, iTheme, bTypes, frmParent);
        }

        public MessageDisplay(string strDesc, Theme.Themes theme = Theme.Themes.Informative, ButtonType buttons = ButtonType.Okay, Form frmParent = null) : this()
        {
            // The title is the theme's enum name, so Caution gives the title "Caution".
            NowShowForm(theme.ToString(), strDesc, theme, buttons, frmParent);
        }

        public DialogResult NowShowForm(string strTitle, string strDesc, Theme.Themes iTheme, ButtonType bTypes, Form frmParent)
        {
            Text = strTitle;
            lblTitle.Text = strTitle;
            lblDesc.Text = strDesc;
            pnlHeader.BackColor = ThemeColor(iTheme);
            picIcon.Image = ThemeIcon(iTheme).ToBitmap();

            // Cleared first so that a repeat call does not add a second set of buttons.
            pnlButtons.Controls.Clear();
            if (bTypes == ButtonType.YesNo)
            {
                // With right-to-left flow, No (added first) sits rightmost and Yes to its left;
                // Esc returns No and Enter returns Yes.
                CancelButton = AddButton("No", DialogResult.No);
                AcceptButton = AddButton("Yes", DialogResult.Yes);
            }
            else
            {
                AcceptButton = AddButton("Okay", DialogResult.OK);
            }

            // Each button's DialogResult ends ShowDialog with that value.
            return frmParent == null ? ShowDialog() : ShowDialog(frmParent);
        }

        private Button AddButton(string text, DialogResult result)
        {
            var button = new Button { Text = text, DialogResult = result, Size = new Size(90, 28) };
            pnlButtons.Controls.Add(button);
            return button;
        }

        private static Color ThemeColor(Theme.Themes theme)
        {
            switch (theme)
            {
                // Any theme without a case, Informative here, falls to SteelBlue.
                case Theme.Themes.Error: return Color.Firebrick;
                case Theme.Themes.Caution: return Color.DarkOrange;
                case Theme.Themes.Success: return Color.SeaGreen;
                case Theme.Themes.Question: return Color.MediumPurple;
                default: return Color.SteelBlue;
            }
        }

        private static Icon ThemeIcon(Theme.Themes theme)
        {
            switch (theme)
            {
                case Theme.Themes.Error: return SystemIcons.Error;
                case Theme.Themes.Caution: return SystemIcons.Warning;
                case Theme.Themes.Question: return SystemIcons.Question;
                // Success and Informative both land here, so they differ only in header colour.
                default: return SystemIcons.Information;
            }
        }

        /// <summary>
        /// Docked controls are laid out from the last added: the header takes the top, the buttons
        /// take the bottom, and the Fill label gets the rest.
        /// </summary>
        private void InitializeComponent()
        {
            SuspendLayout();
            picIcon.Location = new Point(12, 12);
            picIcon.Size = new Size(32, 32);
            picIcon.SizeMode = PictureBoxSizeMode.CenterImage;
            lblTitle.Font = new Font(Font.FontFamily, 12F, FontStyle.Bold);
            lblTitle.ForeColor = Color.White;
            lblTitle.Location = new Point(56, 12);
            lblTitle.Size = new Size(380, 32);
            lblTitle.TextAlign = ContentAlignment.MiddleLeft;
            pnlHeader.Dock = DockStyle.Top;
            pnlHeader.Height = 56;
            pnlHeader.Controls.Add(picIcon);
            pnlHeader.Controls.Add(lblTitle);
            lblDesc.Dock = DockStyle.Fill;
            lblDesc.Padding = new Padding(12);
            pnlButtons.Dock = DockStyle.Bottom;
            pnlButtons.FlowDirection = FlowDirection.RightToLeft;
            pnlButtons.Height = 44;
            pnlButtons.Padding = new Padding(6);
            ClientSize = new Size(448, 200);
            Controls.Add(lblDesc);
            Controls.Add(pnlButtons);
            Controls.Add(pnlHeader);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            Name = "MessageDisplay";
            ResumeLayout(false);
        }
    }
}
