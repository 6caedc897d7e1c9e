/*
 * Starts the Windows Forms importer form on an STA thread; an exception escaping it shows a
 * message box, and Main then returns.
 */
using System;
using System.Windows.Forms;
namespace IxvaNo
{
    internal static class Program
    {
        [STAThread]
        private static void Main()
        {
            try
            {
                Application.EnableVisualStyles();
                Application.SetCompatibleTextRenderingDefault(false);
                Application.Run(new ImporterForm());
            }
            catch (Exception)
            {
                MessageBox.Show("Uncaught Exception...Program will now exit.");
            }
        }
    }
}
