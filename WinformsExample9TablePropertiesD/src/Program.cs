using System;
using System.Windows.Forms;

namespace Winforms_Example_9___Table_Properties_Dialog
{
    internal static class Program
    {
        [STAThread]
        private static void Main()
        {
            Application.EnableVisualStyles();
            // An editing job that needs a browser engine the platform lacks reports its error
            // instead of ending the program.
            Application.ThreadException += (sender, e) => MessageBox.Show(e.Exception.Message);
            Application.Run(new Form1());
        }
    }
}
