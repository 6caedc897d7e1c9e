// A stand-in for JumpListHelpers (the library is not served here). It gives a main form the jump-list members its
// callers use: task links that start the program with a command (AddTaskSelfLink, Refresh), the
// JumpListCommandReceived event that hands such a command to the form, and ProgramManager.Run, which starts the form.
// There is no taskbar under Mono/X11: Refresh keeps the links in Tasks, and a command given on the command line as
// "/JUMPLISTCOMMAND:<name>" (the form a self link starts the program with) is raised once the form is shown.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace JumpListHelpers
{
    /// <summary>The command a jump-list task link carries.</summary>
    public class CommandEventArgs : EventArgs
    {
        public CommandEventArgs(string commandName) { CommandName = commandName; }
        public string CommandName { get; }
    }

    /// <summary>One task link: its title and the command the program is started with.</summary>
    public class JumpListTask
    {
        public string Title { get; set; }
        public string CommandName { get; set; }
        public string Arguments => ProgramManager.CommandSwitch + CommandName;
    }

    /// <summary>The task links of the program's jump list.</summary>
    public class JumpListManager
    {
        private readonly List<JumpListTask> pending = new List<JumpListTask>();

        /// <summary>The links published by the last Refresh.</summary>
        public IReadOnlyList<JumpListTask> Tasks { get; private set; } = new List<JumpListTask>();

        /// <summary>Adds a link that starts this program with the given command.</summary>
        public void AddTaskSelfLink(string title, string commandName)
        {
            pending.RemoveAll(t => t.CommandName == commandName);
            pending.Add(new JumpListTask { Title = title, CommandName = commandName });
        }

        /// <summary>Publishes the added links.</summary>
        public void Refresh()
        {
            Tasks = pending.ToList();
        }
    }

    /// <summary>A main form with a jump list; a command from a task link raises JumpListCommandReceived.</summary>
    public class JumpListMainFormBase : Form
    {
        public event EventHandler<CommandEventArgs> JumpListCommandReceived;

        public JumpListManager JumpListManager { get; } = new JumpListManager();

        /// <summary>Hands a task link's command to the form.</summary>
        public void ReceiveJumpListCommand(string commandName)
        {
            JumpListCommandReceived?.Invoke(this, new CommandEventArgs(commandName));
        }
    }

    /// <summary>Starts the program's main form.</summary>
    public static class ProgramManager
    {
        public const string CommandSwitch = "/JUMPLISTCOMMAND:";

        /// <summary>The name the program was started under.</summary>
        public static string ApplicationId { get; private set; }

        /// <summary>Creates the main form of the given type and runs it; a command the program was started with is raised once it is shown.</summary>
        public static void Run(Type mainFormType, string applicationId)
        {
            ApplicationId = applicationId;
            var form = (Form)Activator.CreateInstance(mainFormType);
            string command = Environment.GetCommandLineArgs().Skip(1)
                .FirstOrDefault(a => a.StartsWith(CommandSwitch, StringComparison.OrdinalIgnoreCase));
            if (command != null && form is JumpListMainFormBase main)
            {
                form.Shown += (s, e) => main.ReceiveJumpListCommand(command.Substring(CommandSwitch.Length));
            }
            Application.Run(form);
        }
    }
}
