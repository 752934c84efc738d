/*
 * Runs frmModello as the main window, in a single-threaded apartment.
 */
using System;
using System.Windows.Forms;

namespace CU2017
{
    internal static class Program
    {
        [STAThread]
        private static void Main()
        {
            Application.Run(new frmModello());
        }
    }
}
