using System.Linq;
using System.Windows.Forms;
using Solbevex;
using Winforms_Example_9___Table_Properties_Dialog;
using Xunit;

public class Form1Tests
{
    [Fact]
    public void Form1HostsTheEditorAndAddsItsTablePropertiesButton()
    {
        using (var form = new Form1())
        {
            form.Show();
            var editor = form.Controls.OfType<HTMLEditControl>().Single();
            Assert.Contains(editor.ToolStripItems.Cast<ToolStripItem>(), item => item.Text == "Table Properties");
        }
    }
}
