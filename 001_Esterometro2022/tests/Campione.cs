/*
 * Helpers shared by the tests. Database builds a fresh SQLite file in the temp folder by piping a
 * script into the sqlite3 command-line tool. ChiudendoMessaggi runs an action while a timer closes
 * each message box it finds. Parallel runs are turned off because the tests share basModulo's
 * static fields and one log file.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Esterometro2022.Tests
{
    static class Campione
    {
        // A database made by sqlite3 from a script of stubs/db ("" for one with no tables).
        public static string Database(string script)
        {
            string file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".db");
            var sqlite = Process.Start(new ProcessStartInfo("sqlite3", file) { RedirectStandardInput = true, UseShellExecute = false });
            // An empty script name sends only VACUUM, which leaves a database file with no tables.
            sqlite.StandardInput.Write(script.Length == 0 ? "VACUUM;" : File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "db", script)));
            sqlite.StandardInput.Close();
            sqlite.WaitForExit();
            return file;
        }

        // Runs the action, closing every message box it opens; gives their captions.
        public static List<string> ChiudendoMessaggi(Action azione)
        {
            var captions = new List<string>();
            // This WinForms timer ticks only while a message loop runs, such as the loop of a
            // modal box opened by the action, so it can close boxes that would otherwise block.
            var timer = new Timer { Interval = 100 };
            timer.Tick += (s, e) =>
            {
                foreach (var box in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name.Contains("MessageBox")).ToList())
                {
                    captions.Add(box.Text);
                    box.Close();
                }
            };
            timer.Start();
            azione();
            timer.Dispose();
            return captions;
        }
    }
}
