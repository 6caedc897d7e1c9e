/*
 * Shows a full-screen, borderless, topmost login form on the monitor under the cursor and draws
 * all of it by hand: a gray backdrop, a centered panel image, the typed username, the password as
 * dots, a blinking caret, drag selections, a hover tint and a fading warning. A 20 ms timer
 * repaints the panel. The input handlers and VerifyCredentials only set state flags, and OnPaint
 * advances the animation values (hover alpha, warning opacity) from them. Clicking the login area,
 * or pressing Enter in the password field, runs VerifyCredentials on a worker task with a 10
 * second limit; on success it stores the user in SecurityManager and closes the form.
 * HasPermissions returns at once if the current user already holds the permission; otherwise it
 * shows this form as a dialog and checks again once it closes.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Text;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using System.Windows.Forms;
using DataservAnalytics;
using MeldeNor.Utilities.Extensions;
using TormeMex;
using Math = System.Math;

namespace MeldeNor
{
   public class LoginScreen : Form
   {
      private IContainer components;
      private Timer UpdateTimer;
      /// <summary>
      /// Kept across paints so its stopwatch holds the blink phase from one frame to the next.
      /// </summary>
      private readonly Caret MouseCaret = new Caret();
      /// <summary>
      /// True while keystrokes go to the username and false while they go to the password; it also
      /// decides where the caret is drawn.
      /// </summary>
      private bool UserFocused = true;

      private string Username = "";
      private string Password = "";

      /// <summary>
      /// Layout values for the 1x panel art; the matching properties below multiply them by
      /// resolutionFactor before use.
      /// </summary>
      private int _boundsX;
      private int _boundsY;
      private int _boundsWidth = 600;
      private int _boundsHeight = 500;

      private int _loginX = 171;
      private int _loginY = 314;
      private int _loginWidth = 282;
      private int _loginHeight = 51;

      private int _textBoxWidth = 235;
      private int _textBoxHeight = 45;
      private int _userX = 218;
      private int _userY = 190;
      private int _passX = 218;
      private int _passY = 243;

      private int _warningX = 132;
      private int _warningY = 407;

      /// <summary>
      /// Left edge and top of the close box inside the panel; its width is the rest of the panel,
      /// (600 − 572) = 28 px at factor 1.
      /// </summary>
      private int _closeX = 572;
      private int _closeY = 3;

      /// <summary>
      /// Full-screen backdrop, filled once with backFill and drawn first on every paint.
      /// </summary>
      private Bitmap Screen;

      private Bitmap Login;
      /// <summary>
      /// Panel-sized buffer that the panel is composed into before one blit to the form; created on
      /// the first paint.
      /// </summary>
      private Bitmap OffScreen;

      private Bitmap Warning;
      private string WarningString = "";
      /// <summary>
      /// Kept between 0 and 1; OnPaint moves it 0.03 per paint toward 1 while Fade is true and
      /// toward 0 otherwise, and draws no warning at 0.
      /// </summary>
      private float WarningOpacity;
      private bool Fade;

      private Image Clock;

      /// <summary>
      /// Letter boxes in form coordinates that are highlighted on paint; Selected holds the
      /// matching characters of the real text, never the dots.
      /// </summary>
      private List<Rectangle> SelectedRange = new List<Rectangle>();
      private string Selected = "";

      /// <summary>
      /// Hit rectangles in form coordinates, built once in the constructor; LocalLoginArea is the
      /// same button box relative to the panel, for drawing into OffScreen.
      /// </summary>
      private Rectangle ScreenBounds;
      private Rectangle FormBounds;
      private Rectangle LoginArea;
      private Rectangle LocalLoginArea;
      private Rectangle UserArea;
      private Rectangle PassArea;
      private Rectangle XArea;

      /// <summary>
      /// Tint alpha over the login button: rises 5 per paint up to 50 while hovered and falls 5 per
      /// paint to 0 otherwise, so a full tint takes ten paints.
      /// </summary>
      private int Alpha;

      private const char DotCharacter = '•';
      /// <summary>
      /// Permission name passed to VerifyCredentials and shown in the warning when the user lacks
      /// it.
      /// </summary>
      private string Permissions = "";

      private Color backFill = Color.FromArgb(135, 135, 135);
      private Font TextFont;

      /// <summary>
      /// Set while a verification runs: it blocks a second VerifyCredentials, shows the spinning
      /// wheel and turns the hover tint black.
      /// </summary>
      private bool Waiting;
      private bool highResolution;
      /// <summary>
      /// 2 on the high-resolution path, else 1; it stays 0 until the constructor sets it, so every
      /// scaled property reads 0 before then.
      /// </summary>
      private int resolutionFactor;

      public LoginScreen(string permissions)
      {
         Permissions = permissions;
         // Must run before the timer is used below, because it creates UpdateTimer.
         InitializeComponent();
         DoubleBuffered = true;
         Screen screen = System.Windows.Forms.Screen.FromPoint(new Point(Cursor.Position.X, Cursor.Position.Y));
         ScreenBounds = screen.Bounds;

         Bounds = ScreenBounds;

         Screen = new Bitmap(ScreenBounds.Width, ScreenBounds.Height, PixelFormat.Format32bppArgb);
         using (Graphics g = Graphics.FromImage(Screen))
            g.Clear(backFill);

         // The large assets need a screen wider than 1920 with at least 1080 rows and, checked
         // below, a horizontal DPI of at least 130; a 3840x2160 screen at 96 DPI stays at factor
         // 1.
         highResolution = (ScreenBounds.Width > 1920 && ScreenBounds.Height >= 1080);
         uint idpix = 0, idpiy;
         try
         {
            // If the DPI query throws, idpix keeps 0 and the test below turns the high-resolution
            // path off.
            screen.GetDpi(DpiType.Angular, out idpix, out idpiy);
         }
         catch (Exception)
         { // ignored
         }

         if (idpix < 130)
            highResolution = false;

         // Set before any scaled property is read, since the centering and rectangles below depend
         // on it.
         resolutionFactor = highResolution ? 2 : 1;
         Login = highResolution ? Properties.Resources.login_4k : Properties.Resources.login_l;
         Warning = highResolution ? Properties.Resources.warning_4k : Properties.Resources.warning;

         Clock = MeldeNor.Properties.Resources.wheel;
         // Centers the panel on the monitor: a 1920-wide screen at factor 1 gives 960 − 300 = 660.
         BoundsX = ScreenBounds.Width / 2 - BoundsWidth / 2;
         BoundsY = ScreenBounds.Height / 2 - BoundsHeight / 2;

         FormBounds = new Rectangle(BoundsX, BoundsY, BoundsWidth, BoundsHeight);
         LoginArea = new Rectangle(BoundsX + LoginX, BoundsY + LoginY, LoginWidth, LoginHeight);
         LocalLoginArea = new Rectangle(LoginX, LoginY, LoginWidth, LoginHeight);
         UserArea = new Rectangle(BoundsX + UserX, BoundsY + UserY, TextBoxWidth, TextBoxHeight);
         PassArea = new Rectangle(BoundsX + PassX, BoundsY + PassY, TextBoxWidth, TextBoxHeight);
         XArea = new Rectangle(BoundsX + CloseX, BoundsY + CloseY, BoundsWidth - CloseX, 20 * resolutionFactor);
         TextFont = new Font("Arial", 14 * resolutionFactor, FontStyle.Bold);
         UpdateTimer.Tick += Tick;
         // Starts frame advance for the animated wheel; OnPaint calls UpdateFrames only while
         // Waiting.
         ImageAnimator.Animate(Clock, null);
         UpdateTimer.Start();
      }

      ~LoginScreen()
      {
         Screen.Dispose();
         Login.Dispose();
         OffScreen.Dispose();
         Warning.Dispose();
         Clock.Dispose();
         UpdateTimer.Stop();
         UpdateTimer.Dispose();
      }

      /// <summary>
      /// Each getter multiplies the 1x field by resolutionFactor, e.g. LoginX 171 becomes 342 at
      /// factor 2; setters store the unscaled value.
      /// </summary>
      private int BoundsX { get => _boundsX; set => _boundsX = value; }
      public int BoundsY { get => _boundsY; set => _boundsY = value; }
      public int BoundsWidth { get => _boundsWidth*resolutionFactor; set => _boundsWidth = value; }
      public int BoundsHeight { get => _boundsHeight*resolutionFactor; set => _boundsHeight = value; }

      public int LoginX { get => _loginX * resolutionFactor; set => _loginX = value; }
      public int LoginY { get => _loginY * resolutionFactor; set => _loginY = value; }
      public int LoginWidth { get => _loginWidth * resolutionFactor; set => _loginWidth = value; }
      public int LoginHeight { get => _loginHeight * resolutionFactor; set => _loginHeight = value; }
      public int TextBoxWidth { get => _textBoxWidth * resolutionFactor; set => _textBoxWidth = value; }
      public int TextBoxHeight { get => _textBoxHeight * resolutionFactor; set => _textBoxHeight = value; }
      public int UserX { get => _userX * resolutionFactor; set => _userX = value; }
      public int UserY { get => _userY * resolutionFactor; set => _userY = value; }
      public int PassX { get => _passX * resolutionFactor; set => _passX = value; }
      public int PassY { get => _passY * resolutionFactor; set => _passY = value; }
      public int WarningX { get => _warningX * resolutionFactor; set => _warningX = value; }
      public int WarningY { get => _warningY * resolutionFactor; set => _warningY = value; }
      public int CloseX { get => _closeX * resolutionFactor; set => _closeX = value; }
      public int CloseY { get => _closeY * resolutionFactor; set => _closeY = value; }
      /// <summary>
      /// Repaints only the panel rectangle, and Update makes that paint run now instead of waiting
      /// in the message queue.
      /// </summary>
      private void Tick( object source, EventArgs e)
      {
         Invalidate(FormBounds);
         Update();
      }
      //This is the login button
      private async void LoginScreen_MouseDown(object sender, MouseEventArgs e)
      {
         // Any click drops the current selection before the hit test.
         SelectedRange.Clear();
         Selected = "";
         if (LoginArea.Contains(e.Location))
         {
            int timeout = 10000;
            // Verification runs on a thread-pool task so the UI keeps painting the wheel; WhenAny
            // resumes on whichever finishes first, the task or the 10 second delay.
            var verifyTask = Task.Run(() => VerifyCredentials(Username, Password, Permissions));
            var winner = await Task.WhenAny(verifyTask, Task.Delay(timeout));
            // On timeout Waiting is cleared so a new attempt can start; the earlier task is not
            // cancelled.
            if (winner != verifyTask)
            {
               ShowWarning("Verify Credentials Timed Out.");
               Waiting = false;
            }
         }
         else if (UserArea.Contains(e.Location))
         {
            UserFocused = true;
         }
         else if (PassArea.Contains(e.Location))
         {
            UserFocused = false;
         } else if (XArea.Contains(e.Location))
            Invoke(new MethodInvoker(() =>
            {
               // Close box: the timer is stopped before the form closes and is disposed.
               UpdateTimer.Stop();
               Close();
               Dispose();
            }));
      }

      private void LoginScreen_MouseMove(object sender, MouseEventArgs e)
      {
         // Dragging with the left button grows the selection one letter at a time, adding each
         // letter box the pointer enters only once.
         if (e.Button == MouseButtons.Left)
         {
            if (UserArea.Contains(e.Location))
            {
               UserFocused = true;
               // Boxes are measured on the text as painted; for the password that is one dot per
               // character, so box j still matches Password[j].
               SelectableText user = new SelectableText(Username, TextFont, UserArea);
               Rectangle[] boundsU = user.GetLetterBounds(Graphics.FromImage(Screen), highResolution);
               for (int i = 0; i < boundsU.Length; i++)
               {
                  if (boundsU[i].Contains(e.Location) && !SelectedRange.Contains(boundsU[i]))
                  {
                     SelectedRange.Add(boundsU[i]);
                     // Rebuilds Selected in text order from every character whose box is in
                     // SelectedRange, e.g. dragging over boxes 2 and 3 of 'admin' gives 'dm'.
                     Selected = new string(user.text.Where((c, j) => SelectedRange.Contains(boundsU[j])).ToArray());
                  }
               }
            }
            else if (PassArea.Contains(e.Location))
            {
               UserFocused = false;
               string dots = "";
               for (int i = 0; i < Password.Length; i++)
                  dots += DotCharacter;
               SelectableText pass = new SelectableText(dots, TextFont, PassArea);
               Rectangle[] boundsP = pass.GetLetterBounds(Graphics.FromImage(Screen), highResolution);
               for (int i = 0; i < boundsP.Length; i++)
               {
                  if (boundsP[i].Contains(e.Location) && !SelectedRange.Contains(boundsP[i]))
                  {
                     SelectedRange.Add(boundsP[i]);
                     Selected = new string(Password.Where((c, j) => SelectedRange.Contains(boundsP[j])).ToArray());
                  }
               }
            }
         }
      }

      /// <summary>
      /// A double-click selects the whole field under the pointer.
      /// </summary>
      private void LoginScreen_MouseDoubleClick(object sender, MouseEventArgs e)
      {
         if (UserArea.Contains(e.Location))
            SelectUsername();
         else if (PassArea.Contains(e.Location))
            SelectPassword();
      }

      /// <summary>
      /// Replaces any selection with the full username and one box per character.
      /// </summary>
      private void SelectUsername()
      {
         SelectedRange.Clear();
         Selected = Username;
         SelectedRange.AddRange(new SelectableText(Selected, TextFont, UserArea).GetLetterBounds(Graphics.FromImage(Screen), highResolution));
      }

      /// <summary>
      /// Like SelectUsername, but the boxes come from the dot string so they line up with what is
      /// painted.
      /// </summary>
      private void SelectPassword()
      {
         SelectedRange.Clear();
         Selected = Password;
         string dots = "";
         for (int i = 0; i < Password.Length; i++)
            dots += DotCharacter;
         SelectedRange.AddRange(new SelectableText(dots, TextFont, PassArea).GetLetterBounds(Graphics.FromImage(Screen), highResolution));
      }
      //This is a 'go' button on the keyboard
      private async void FormKeyPressed(object sender, KeyPressEventArgs e)
      {
         char key = e.KeyChar;
         // Typing over a selection first deletes it; Tab and Enter leave it in place.
         if (SelectedRange.Count > 0 && !key.Equals('\t') && !key.Equals('\r')) //Delete highlighted
         {
            // String.Replace removes every occurrence of the selected text in the focused field,
            // e.g. 'abab' with 'ab' selected becomes empty.
            if (UserFocused)
               Username = Username.Replace(Selected, "");
            else
               Password = Password.Replace(Selected, "");
         }
         // Printable characters go to the focused field only and clear the warning so it fades
         // out.
         if (char.IsLetterOrDigit(key) || char.IsSymbol(key) || char.IsPunctuation(key))
         {
            Username += UserFocused ? key.ToString() : "";
            Password += UserFocused ? "" : key.ToString();
            ClearWarning();
         }
         else if (key.Equals('\t')) //Tab
         {
            // Tab switches fields and selects the new field's contents when they are not blank;
            // the early return keeps that selection from being cleared at the end.
            UserFocused = !UserFocused;
            if (UserFocused)
            {
               if (!string.IsNullOrWhiteSpace(Username))
               {
                  SelectUsername();
                  return;
               }
            }
            else if (!string.IsNullOrWhiteSpace(Password))
            {
               SelectPassword();
               return;
            }
         }
         else if (key.Equals(' '))
         {
            Username += UserFocused ? " " : "";
            Password += UserFocused ? "" : " ";
         }
         else if (key.Equals('\b') || key.Equals('.')) //Backspace
         {
            // A selection was already removed above, so one character is trimmed only when nothing
            // is selected; Math.Max keeps an empty field empty.
            if (string.IsNullOrWhiteSpace(Selected))
            {
               Username = UserFocused ? Username.Substring(0, Math.Max(Username.Length - 1, 0)) : Username;
               Password = UserFocused ? Password : Password.Substring(0, Math.Max(Password.Length - 1, 0));
            }
            ClearWarning();
         }
         else if (key.Equals('\r')) // Enter key
         {
            // Enter in the username field moves to the password and selects it instead of logging
            // in.
            if (UserFocused)
            {
               UserFocused = false;
               SelectPassword();
               return;
            }
            else
            {
               // Same 10 second race as the login button.
               int timeout = 10000;
               var verifyTask = Task.Run(() => VerifyCredentials(Username, Password, Permissions));
               var winner = await Task.WhenAny(verifyTask, Task.Delay(timeout));
               if (winner != verifyTask)
               {
                  ShowWarning("Verify Credentials Timed Out.");
                  Waiting = false;
               }
            }
         }
         // Every path that does not return early ends with no selection.
         Selected = "";
         SelectedRange.Clear();
      }

      /// <summary>
      /// Returns whether the logged-in user, or one who logs in through this dialog, holds the
      /// given permission.
      /// </summary>
      public static async Task<bool> HasPermissions(string permissions, Form form = null)
      {
         // Records each permission check as a 'Security' analytics event.
         Analytics.Instance.Event("Security", new Dictionary<string, string> { { "Permission", permissions } });
         SecurityManager security = SecurityManager.getInstance();
         BeltadorUser user = security.CurrentUser;
         
         if (user != null)
         {
            // A user past the logout time is logged out unless the timeout is bypassed; otherwise
            // the user record is fetched again by name and stored as current.
            if (!security.BypassTimeout && security.CurrentUser.HasTimedOut(security.LogoutTime))
            {
               security.SetLoggedInUser(null);
               user = security.CurrentUser;
            }
            else
            {
               security.SetLoggedInUser(security.GetUser(user.Username, ""));
               user = security.CurrentUser;
            }
         }

         // The dialog is shown only when there is no user or the user fails the challenge.
         if(user != null && user.ChallengePermissions(permissions))
            return true;

         using (LoginScreen loginScreen = new LoginScreen(permissions))
         {
            loginScreen.TopMost = true;
            // ShowDialog blocks until VerifyCredentials or the close box closes the form.
            loginScreen.ShowDialog();
            while (loginScreen.Visible) ;
            loginScreen.Dispose();
         }

         // CurrentUser is read again because a successful login in the dialog replaced it.
         return (security.CurrentUser != null && security.CurrentUser.ChallengePermissions(permissions));
      }

      //If the credentials are verified it closes the screen and logs into the software,
      //otherwise it shows a warning.
      private void VerifyCredentials (string username, string password, string permissions = "")
      {
         try
         {
            // Guards against overlapping attempts; each failure path below clears Waiting again.
            if (Waiting)
               return;
            Waiting = true;
            // Blank or whitespace-only fields fail before any session is started.
            if (string.IsNullOrWhiteSpace(username) || string.IsNullOrWhiteSpace(password))
            {
               ShowWarning("Fields cannot be blank");
               Waiting = false;
               return;
            }

            SecurityManager.SessionResponse response =
                  SecurityManager.getInstance().StartSecureSession(username, password);
            SecurityManager.SessionTypes responseCode = response.ResponseCode;
            string responseMessage = response.ResponseMessage;
            Console.Out.WriteLine(@"Security Session message: " + responseMessage);
            // Both Remote_Successful and Local go on to look the user up by name. All other codes
            // end in a warning.
            if (responseCode == SecurityManager.SessionTypes.Remote_Successful || responseCode == SecurityManager.SessionTypes.Local)
            {
               // After the session is accepted, the user is looked up by name; a null result is
               // reported as a connection problem.
               BeltadorUser user = SecurityManager.getInstance().GetUser(username, "");
               if (user == null)
               {
                  ShowWarning("Cannot connect");
                  Waiting = false;
                  return;
               }

               // The password is checked on the user object before permissions are challenged.
               if (user.IsValidLogin(username, password))
               {
                  if (permissions != null)
                  {
                     // On success the user is stored and the form closed through Invoke on the UI
                     // thread, since this method runs on a worker task; Waiting stays true, so the
                     // wheel spins until the form closes.
                     if (user.ChallengePermissions(permissions))
                        Invoke(new MethodInvoker(() =>
                     {
                        SecurityManager.getInstance().SetLoggedInUser(user);
                        UpdateTimer.Stop();
                        Close();
                        Dispose();
                     }));
                     else
                     {
                        ShowWarning("User does not have the ability to \n '" + permissions + "'");
                        Waiting = false;
                     }
                  }
                  else
                  {
                     ShowWarning("Permissions not found");
                        Waiting = false;
                     }
               }
               else
               {
                  ShowWarning("Incorrect Username or Password");
                  Waiting = false;
               }
            }
            else if (responseCode == SecurityManager.SessionTypes.Remote_Failure && Regex.IsMatch(responseMessage, "username or password are incorrect.", RegexOptions.Compiled))
            {
               // Reached only for a Remote_Failure whose message matches the pattern above.
               ShowWarning("Incorrect Username or Password.");
               Waiting = false;
            }
            else
            {
               // Any other response code, or a Remote_Failure with another message, is reported as
               // a connection failure.
               ShowWarning("Could not establish connection");
               Waiting = false;
            }
         }
         catch (Exception)
         {
            // Any exception from the session or lookup becomes a generic warning and frees the
            // guard.
            ShowWarning("Login failed");
            Waiting = false;
            return;
         }
      }

      /// <summary>
      /// Restarts the fade-in from 0.01 with new text; at 0.03 per paint it reaches 1 after 33
      /// paints (0.01 + 33 × 0.03).
      /// </summary>
      private void ShowWarning (string warn)
      {
         WarningString = warn;
         WarningOpacity = 0.01f;
         Fade = true;
      }

      /// <summary>
      /// Only reverses the fade; the text stays until the opacity reaches 0 and drawing stops.
      /// </summary>
      private void ClearWarning ()
      {
         Fade = false;
      }

      /// <summary>
      /// Paint order: backdrop, then the panel composed in OffScreen, then the blit, then the
      /// selection boxes on top in form coordinates.
      /// </summary>
      protected override void OnPaint(PaintEventArgs e)
      {
         TextFont = new Font("Arial", 14*resolutionFactor, FontStyle.Bold);
         //Used for text rendering
         e.Graphics.TextRenderingHint = TextRenderingHint.AntiAlias;
         e.Graphics.SmoothingMode = SmoothingMode.AntiAlias;

         e.Graphics.DrawImage(Screen, 0, 0);
         // Created once at panel size, then reused and cleared on every paint.
         if (OffScreen == null)
            OffScreen = new Bitmap(BoundsWidth, BoundsHeight);

         Graphics g = Graphics.FromImage(OffScreen);
         g.TextRenderingHint = TextRenderingHint.AntiAlias;
         g.SmoothingMode = SmoothingMode.AntiAlias;

         g.Clear(this.BackColor);


         // The drawing position is recomputed from the monitor under the cursor; the hit
         // rectangles keep the position set in the constructor.
         ScreenBounds = System.Windows.Forms.Screen.FromPoint(new Point(Cursor.Position.X, Cursor.Position.Y)).Bounds;
         int boundsX = ScreenBounds.Width / 2 - BoundsWidth / 2;
         int boundsY = ScreenBounds.Height / 2 - BoundsHeight / 2;

         // Panel art is stretched to the scaled panel size.
         g.DrawImage(Login, 0, 0, BoundsWidth, BoundsHeight);

         if (Waiting)
         {
            ImageAnimator.UpdateFrames(Clock);
            g.DrawImage(Clock, 500*resolutionFactor, 385*resolutionFactor);
         }

         Font font = new Font("Arial", 18*resolutionFactor, FontStyle.Regular);
         g.DrawString("x", font, Brushes.Black, CloseX, CloseY);
         //--USERNAME--
         g.DrawString(Username, TextFont, Brushes.White, UserX+5 * resolutionFactor, UserY+10 * resolutionFactor);

         // The username is drawn at +5,+10 from its box and the dots at +5,+12; GetLetterBounds
         // starts at the same +5,+10, so highlights line up with the letters.
         string passTyped = DrawPassword(g, Password, TextFont, Brushes.White, PassX + 5 * resolutionFactor, PassY + 12 * resolutionFactor);


         //--CARETS--
         int caretHeight = 0;
         // The caret goes after the measured width of the focused text, using the dots for the
         // password, 2 px to the left so it sits against the last letter.
         int length = (int)g.MeasureString(UserFocused ? Username : passTyped, TextFont).Width;
         MouseCaret.DrawCaret(g, TextFont, Brushes.White, ((UserFocused) ? UserX : PassX) + length - 2*resolutionFactor,((UserFocused) ? UserY : PassY) + caretHeight + 8 * resolutionFactor);

         //--TRANSPARENCY--

         using (Brush transparency = new SolidBrush(Color.FromArgb(Alpha, Waiting ? Color.Black : Color.White)))
         {
            // LocalLoginArea is panel-relative because g draws into OffScreen; Alpha comes from
            // the previous paint's hover update.
            g.FillRectangle(transparency, LocalLoginArea);
         }

         //--WARNING--
         if (WarningOpacity > 0)
         {
            // The faded copy is disposed right after it is drawn.
            using (Bitmap fadedWarning = ChangeOpacity(Warning, WarningOpacity))
               g.DrawImageUnscaled(fadedWarning, WarningX, WarningY);
            // Step, then clamp to [0,1]: with Fade set, 0.01 climbs to 1 and holds there; without
            // it, the value falls to 0 and this block stops running.
            WarningOpacity += Fade ? 0.03f : -0.03f;
            WarningOpacity = Math.Max(0, Math.Min(WarningOpacity, 1));
            Font warningFont = new Font("Arial", 14*resolutionFactor, FontStyle.Regular);
            // The text alpha follows the image, e.g. opacity 0.5 gives alpha 127.
            DrawCenteredWarning(g, WarningString, warningFont, new SolidBrush(Color.FromArgb((int)(WarningOpacity*255), Color.Black)));
         }
         g.Dispose();
         
         // The finished panel is copied to the form in one call at the centered position.
         e.Graphics.DrawImageUnscaled(OffScreen, boundsX, boundsY);

         Point mouseLocation = PointToClient(Cursor.Position);

         // Hover is tested after drawing, so the new Alpha shows on the next paint.
         if (LoginArea.Contains(mouseLocation))
         {

            Alpha += 5;
            Alpha = Math.Min(Alpha, 50);
         }
         else
         {
            Alpha = Math.Max(Alpha - 5, 0);
         }

         // Selection boxes are already in form coordinates, so they go straight onto e.Graphics
         // over the panel as translucent blue.
         SelectedRange.ForEach(x =>
         {
            e.Graphics.FillRectangle(new SolidBrush(Color.FromArgb(70, Color.MediumBlue)), x);
         });
      }

      /// <summary>
      /// Draws one dot per password character and returns the dot string so the caret can be placed
      /// by its width.
      /// </summary>
      private string DrawPassword(Graphics g, string pw, Font font, Brush brush, int x, int y)
      {
         string dots = "";
         for (int i = 0; i < pw.Length; i++)
            dots += "•";
         g.DrawString(dots, font, brush, x, y);
         return dots;
      }

      /// <summary>
      /// Centers the text on a fixed point inside the warning image, (190, 27) at 1x, by
      /// subtracting half its measured size, then moves it 5 px right and 3 px down, scaled.
      /// </summary>
      private void DrawCenteredWarning (Graphics g, string text, Font font, Brush brush)
      {
         Point WarningCenter = new Point(WarningX + (190*resolutionFactor), WarningY + (27*resolutionFactor));
         SizeF size = g.MeasureString(text, font);
         g.DrawString(text, font, brush, WarningCenter.X - size.Width / 2 + 5 * resolutionFactor, WarningCenter.Y - size.Height / 2 + 3 * resolutionFactor);
      }

      //Captures the screen under the cursor as an image
      private Bitmap GetScreenAsImage ()
      {
         // Copies the whole monitor under the cursor, from that monitor's origin, into a new
         // bitmap of the same size.
         Screen screen = System.Windows.Forms.Screen.FromPoint(new Point(Cursor.Position.X, Cursor.Position.Y));
         Bitmap screenshot = new Bitmap(screen.Bounds.Width, screen.Bounds.Height, PixelFormat.Format32bppArgb);
         Graphics.FromImage(screenshot).CopyFromScreen(screen.Bounds.X, screen.Bounds.Y, 0, 0, screen.Bounds.Size, CopyPixelOperation.SourceCopy);
         return screenshot;
      }

      //Used to create a fade for the warning to appear smoother.
      public static Bitmap ChangeOpacity(Image img, float opacity)
      {
         // Returns a new bitmap that the caller must dispose.
         Bitmap bmp = new Bitmap(img.Width, img.Height);
         Graphics graphics = Graphics.FromImage(bmp);
         // A default ColorMatrix is the identity; Matrix33 scales each pixel's alpha, so opacity
         // 0.25 draws at a quarter of the source alpha.
         ColorMatrix colormatrix = new ColorMatrix { Matrix33 = opacity };

         ImageAttributes imgAttribute = new ImageAttributes();
         imgAttribute.SetColorMatrix(colormatrix, ColorMatrixFlag.Default, ColorAdjustType.Bitmap);
         graphics.DrawImage(img, new Rectangle(0, 0, bmp.Width, bmp.Height), 0, 0, img.Width, img.Height, GraphicsUnit.Pixel, imgAttribute);
         graphics.Dispose();

         return bmp;
      }

      /// <summary>
      /// Clean up any resources being used.
      /// </summary>
      /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
      protected override void Dispose(bool disposing)
      {
         // The designer container owns UpdateTimer, so disposing it also disposes the timer before
         // the form itself is disposed.
         if (disposing && (components != null))
         {
            components.Dispose();
         }
         base.Dispose(disposing);
      }

      /// <summary>
      /// Designer setup: the 20 ms timer and the key and mouse handlers; the 404x109 size is
      /// replaced when the constructor sets Bounds to the whole screen.
      /// </summary>
      private void InitializeComponent()
      {
         this.components = new System.ComponentModel.Container();
         this.UpdateTimer = new System.Windows.Forms.Timer(this.components);
         this.SuspendLayout();
         // 
         // UpdateTimer
         // 
         this.UpdateTimer.Interval = 20;
         // 
         // LoginScreen
         // 
         this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
         this.ClientSize = new System.Drawing.Size(404, 109);
         this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
         this.Name = "LoginScreen";
         this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
         this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
         this.Text = "NewSecurityManager";
         this.TopMost = true;
         this.KeyPress += new System.Windows.Forms.KeyPressEventHandler(this.FormKeyPressed);
         this.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.LoginScreen_MouseDoubleClick);
         this.MouseDown += new System.Windows.Forms.MouseEventHandler(this.LoginScreen_MouseDown);
         this.MouseMove += new System.Windows.Forms.MouseEventHandler(this.LoginScreen_MouseMove);
         this.ResumeLayout(false);

      }
   }

   /// <summary>
   /// Blinking caret: the bar is drawn during the first 499 ms of each cycle and hidden until the
   /// stopwatch passes 999 ms and restarts.
   /// </summary>
   class Caret
   {
   Stopwatch stopwatch;
   public void DrawCaret(Graphics g, Font font, Brush brush, int x, int y)
   {
      if (stopwatch == null)
         stopwatch = Stopwatch.StartNew();

      // On the very first call the stopwatch may still read 0 ms, and then nothing is drawn.
      if (stopwatch.ElapsedMilliseconds <= 0)
         return;

      if (stopwatch.ElapsedMilliseconds < 499)
      {
         g.DrawString("|", font, brush, x, y);
         return;
      }

      // The restart happens on the first call after 999 ms, so the exact cycle length depends on
      // how often paints arrive.
      if (stopwatch.ElapsedMilliseconds > 999)
         stopwatch.Restart();
   }
}

/// <summary>
/// Holds a string, a font and a field rectangle, and lays out one box per character for hit-testing
/// selection drags.
/// </summary>
class SelectableText
{
   public string text;
   public Font font;
   public Rectangle bounds;

   public SelectableText(string _text, Font _font, Rectangle _bounds)
   {
      text = _text;
      font = _font;
      bounds = _bounds;
   }

   //This is the code to measure character widths
   public Rectangle[] GetLetterBounds(Graphics g, bool highRes = false)
   {
       int resolutionFactor = highRes ? 2 : 1;
       g.TextRenderingHint = TextRenderingHint.AntiAlias;
       g.SmoothingMode = SmoothingMode.AntiAlias;
       Point origin = this.bounds.Location;
       char[] chars = text.ToCharArray();

       // An empty text yields an empty array.
       Rectangle[] letters = new Rectangle[chars.Length];

       for (int i = 0; i < chars.Length; i++)
       {
         char c = chars[i];
         SizeF size = MeasureString(c.ToString() ?? "", font, g);
         // letters[0] is Empty only until the first pass fills it, so box 0 starts at the field
         // origin plus (5, 10) × factor and each later box starts at the previous box's right
         // edge; at factor 1, a field at x=300 with a 9 px first glyph gives box 0 at 305–315, and
         // box 1 starts at 315.
         if (letters[0].Equals(Rectangle.Empty))
            letters[0] = new Rectangle(5*resolutionFactor + origin.X, 10*resolutionFactor + origin.Y, (int)size.Width+resolutionFactor, (int)size.Height+5* resolutionFactor);
         else
            letters[i] = new Rectangle(letters[i - 1].X + letters[i - 1].Width, letters[i - 1].Y, (int)size.Width+ resolutionFactor, (int)size.Height+5*resolutionFactor);
      }

      return letters;
   }

   private SizeF MeasureString(string text, Font font, Graphics g)
   {
      // GenericTypographic measures without the default padding, and MeasureTrailingSpaces gives a
      // lone space its real width instead of 0.
      StringFormat sFormat = StringFormat.GenericTypographic;
      sFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces;
      return g.MeasureString(text, font, -1, sFormat);
   }
}
}
