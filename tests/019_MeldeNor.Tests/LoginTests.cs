/*
 * These tests drive LoginScreen.HasPermissions against the SecurityManager singleton in local
 * mode, typing credentials into the screen through its key handler as soon as it opens. They check
 * that a user with the permission is logged in and that a later check opens no screen, and that a
 * wrong password or a missing permission leaves a warning and no one logged in.
 */
using System;
using System.IO;
using System.Windows.Forms;
using MeldeNor;
using TormeMex;
using Xunit;

/// <summary>The login screen over 014's local security store (default accounts operator and cyretor).</summary>
public class LoginTests
{
    /// <summary>
    /// One folder serves the whole class and becomes the current directory, where the local
    /// security store is kept.
    /// </summary>
    static readonly string Folder = Support.NewFolder();

    static SecurityManager Local()
    {
        Support.Init();
        Environment.CurrentDirectory = Folder;
        var sm = SecurityManager.getInstance();
        sm.Mode = SecurityManager.Location_Mode.Local;
        // The logout time is in milliseconds: 5 × 60 × 1000 = 300000, five minutes.
        sm.LogoutTime = 5 * 60 * 1000;
        // The singleton is shared across tests, so each test starts with nobody logged in.
        sm.SetLoggedInUser(null);
        return sm;
    }

    /// <summary>
    /// Each character goes to FormKeyPressed as a key press. A carriage return ends the user name
    /// field and then the password field.
    /// </summary>
    static void Type(LoginScreen screen, string keys)
    {
        foreach (char c in keys)
            Support.Call(screen, "FormKeyPressed", screen, new KeyPressEventArgs(c));
    }

    [Fact]
    public void HasPermissions_AsksForALoginWhenTheUserLacksThePermission_AndLogsInTheUserWhoHasIt()
    {
        var sm = Local();
        sm.SetLoggedInUser(sm.GetUser("operator"));

        // cyretor holds EditRecipe and operator does not, so the check opens the screen and
        // succeeds only after cyretor logs in.
        using (Support.WhenShown<LoginScreen>(s => Type(s, "cyretor\rdataserv\r")))
            Assert.True(LoginScreen.HasPermissions("EditRecipe").Result);
        Assert.Equal("cyretor", sm.LoggedInUserName);

        // Now held: no screen opens.
        Assert.True(LoginScreen.HasPermissions("EditRecipe").Result);
    }

    [Fact]
    public void VerifyCredentials_WarnsOfAWrongPasswordOrAMissingPermission_AndLogsNobodyIn()
    {
        Local();
        string warning = null;
        using (Support.WhenShown<LoginScreen>(s =>
        {
            Type(s, "cyretor\rwrong\r");
            // The warning is set after the typed submit is handled, so messages are pumped until
            // it appears.
            Support.PumpUntil(() => Support.Field<string>(s, "WarningString") != "");
            warning = Support.Field<string>(s, "WarningString");
            // Closing the screen without a valid login makes HasPermissions return false.
            s.Close();
        }))
            Assert.False(LoginScreen.HasPermissions("EditRecipe").Result);
        Assert.Equal("Incorrect Username or Password", warning);
        Assert.Null(SecurityManager.getInstance().CurrentUser);

        using (Support.WhenShown<LoginScreen>(s =>
        {
            Type(s, "operator\rdataserv\r");
            Support.PumpUntil(() => Support.Field<string>(s, "WarningString") != "");
            warning = Support.Field<string>(s, "WarningString");
            s.Close();
        }))
            Assert.False(LoginScreen.HasPermissions("EditRecipe").Result);
        // The warning has a newline in it and quotes the missing permission.
        Assert.Equal("User does not have the ability to \n 'EditRecipe'", warning);
    }
}
