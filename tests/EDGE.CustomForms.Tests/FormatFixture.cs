/*
 * Base for tests that work on the shipped format's data set without the host window. Before each
 * test it deletes settings.xml so no user option carries over, then opens a fresh Format from the
 * test directory. AddRow and AnswerDialog let tests seed rows and answer a modal dialog that a
 * helper call will show.
 */
using System;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using NUnit.Framework;
using SyreRa.EDGE;

namespace EDGE.CustomForms.Tests
{
    /// <summary>
    /// Opens the format 002 ships and starts each test with empty user settings.
    /// </summary>
    public abstract class FormatFixture
    {
        /// <summary>
        /// Replaced before every test, so rows added by one test never reach another.
        /// </summary>
        protected Format Format;

        [SetUp]
        public void OpenFormat()
        {
            File.Delete(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "settings.xml"));
            Format = Format.Open(Path.Combine(TestContext.CurrentContext.TestDirectory, "Formats", "EDGE", "EDGE.xsd"));
        }

        protected DataRow AddRow(string table, params object[] columnsAndValues)
        {
            DataRow row = Format.Edd.Tables[table].NewRow();
            // Arguments alternate column name and value. For example, ("sys_loc_code", "MW-1",
            // "sys_sample_code", "S-1") sets two columns, and an odd count fails on the missing
            // value.
            for (int i = 0; i < columnsAndValues.Length; i += 2)
            {
                row[(string)columnsAndValues[i]] = columnsAndValues[i + 1];
            }
            Format.Edd.Tables[table].Rows.Add(row);
            return row;
        }

        /// <summary>
        /// Presses the named button of the first dialog of the type that opens.
        /// </summary>
        protected static void AnswerDialog<T>(string button) where T : Form
        {
            // The handler is declared first so the lambda can remove itself. It runs on each idle
            // pass until a visible dialog of the type appears, then detaches, which means only one
            // dialog is answered. It must be registered before the call that shows the modal
            // dialog, since that call blocks until the dialog closes.
            EventHandler idle = null;
            idle = (s, e) =>
            {
                T dialog = Application.OpenForms.OfType<T>().FirstOrDefault(f => f.Visible);
                if (dialog != null)
                {
                    Application.Idle -= idle;
                    dialog.Controls.Find(button, true).OfType<Button>().First().PerformClick();
                }
            };
            Application.Idle += idle;
        }
    }
}
