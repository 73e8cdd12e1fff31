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
            Application.Run(new Form1());
        }
    }
}
