/*
 * Starts the updater: enables visual styles, then runs form1's message loop until it closes.
 */
using System;
using System.Windows.Forms;

namespace upd {
    static class Program {
        [STAThread]
        static void Main() {
            Application.EnableVisualStyles();
            Application.Run(new form1());
        }
    }
}
