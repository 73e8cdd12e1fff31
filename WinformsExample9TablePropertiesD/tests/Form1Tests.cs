/*
 * Drives the editor in Form1 as a user would: its Table Properties toolbar button is clicked while
 * a 50-millisecond timer answers any modal dialog that opens. Each tick records the dialog's name
 * and whether its row count is editable, sets two rows, presses OK and reads the non-public
 * TableHTML result.
 */
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Solbevex;
using Winforms_Example_9___Table_Properties_Dialog;
using Xunit;

public class Form1Tests
{
    [Fact]
    public void Form1HostsTheEditorWhoseTablePropertiesButtonAddsANewTableWhereNoneIsUnderTheCursor()
    {
        using (var form = new Form1())
        using (var timer = new Timer { Interval = 50 })
        {
            form.Show();
            var editor = form.Controls.OfType<HTMLEditControl>().Single();
            var button = editor.ToolStripItems.Cast<ToolStripItem>().Single(item => item.Text == "Table Properties");
            var seen = new List<string>();
            // A user's two rows and OK on the dialog that the button opens.
            timer.Tick += (sender, e) =>
            {
                // ToList snapshots the open forms, so a dialog closing after OK cannot disturb the
                // enumeration.
                foreach (var dialog in Application.OpenForms.Cast<Form>().Where(open => open.Modal).ToList())
                {
                    var rows = (NumericUpDown)dialog.Controls.Find("nupTableRows", true).Single();
                    seen.Add(dialog.Name + (rows.Enabled ? " adds" : " edits"));
                    rows.Value = 2;
                    ((Button)dialog.Controls.Find("cmdOK", true).Single()).PerformClick();
                    seen.Add((string)dialog.GetType().GetProperty("TableHTML", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(dialog));
                }
            };
            // The timer starts before the click because a modal dialog holds PerformClick until it
            // closes, and only ticks arriving meanwhile can close it.
            timer.Start();
            button.PerformClick();
            Assert.Equal(new[] { "frmTableProperties adds", "<TABLE><TR><TD></TD></TR><TR><TD></TD></TR></TABLE>" }, seen);
            // The host form must be usable again once the dialog has closed.
            Assert.True(form.Enabled);
        }
    }
}
