/*
 * Hosts an HTML editor that fills the form and, once the form loads, adds a "Table Properties"
 * toolbar button. Clicking the button walks up from the element at the cursor to the nearest
 * enclosing table. It prefills a modal properties dialog with that table's row count, first-row
 * cell count and style background colour. On OK, an existing table gets its bgColor attribute set
 * or removed; with no table found, the dialog's table HTML replaces the selection.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic;
using Solbevex;

namespace Winforms_Example_9___Table_Properties_Dialog
{
    public class Form1 : Form
    {
        private System.ComponentModel.IContainer components;

        public Form1()
        {
            // The handler only runs when the form loads, so HtmlEditControl1 already exists by
            // then.
            Load += Form1_Load;
            InitializeComponent();
        }

        private HTMLEditControl HtmlEditControl1;


        private void Form1_Load(object sender, EventArgs e)
        {
            //add a toolstrip menu.button
            var tablePropertiesButton = HtmlEditControl1.ToolStripItems.Add("Table Properties");
            tablePropertiesButton.Padding = new Padding(3);
            tablePropertiesButton.Click += btnTableProperties_Click;
        }


        private void btnTableProperties_Click(object sender, EventArgs e)
        {
            // Null when the cursor is not inside a table, which leads to insert mode further down.
            var table = FindTableElement(HtmlEditControl1.CurrentWindowsFormsElement);
            var tableDialog = new frmTableProperties(HtmlEditControl1.LanguageFile);
            if (table != null) tableDialog.TableObject = table.DomElement;
            if (tableDialog.TableObject != null)
            {
                try
                {
                    tableDialog.nupTableRows.Text = table.GetElementsByTagName("TR").Count.ToString();
                    // Columns are counted as TD elements in the first TR only. A table whose first
                    // row can't be read ends up in the catch below.
                    tableDialog.nupTableCols.Text = table.GetElementsByTagName("TR")[0].GetElementsByTagName("TD").Count.ToString();
                }
                catch (Exception)
                {
                    Interaction.MsgBox("Table element has no rows or first row has on coloumns.", MsgBoxStyle.OkOnly);
                }

                //fill in the values
                var styles = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                foreach (var declaration in (table.Style ?? "").Split(';'))
                {
                    try
                    {
                        // Pieces without a colon, such as the empty piece after a trailing
                        // semicolon, fail on index [1]. A repeated property fails on Add. Both are
                        // skipped, so the first value wins: "color:red;color:blue;" keeps red.
                        styles.Add(declaration.Split(':')[0].Trim(), declaration.Split(':')[1].Trim());
                    }
                    catch (Exception)
                    {
                    }
                }
                // A background colour set by the style fills an empty colour box, so OK keeps it.
                if (tableDialog.txtTableBackgroundColor.Text == "" && styles.ContainsKey("background-color"))
                    tableDialog.txtTableBackgroundColor.Text = styles["background-color"];
            }

            tableDialog.ShowDialog(this);


            //we need to edit the element
            if (tableDialog.UserCancelled == false && table != null)
            {
                // An emptied colour box removes the attribute by passing null.
                if (tableDialog.txtTableBackgroundColor.Text != "")
                    table.SetAttribute("bgColor", tableDialog.txtTableBackgroundColor.Text);
                else
                    table.SetAttribute("bgColor", null);
            }
            // With no table under the cursor, the new table goes in at the cursor.
            else if (tableDialog.UserCancelled == false)
                HtmlEditControl1.InsertAtCursor(tableDialog.TableHTML, HTMLEditControl.ed_InsertType.ed_InsertReplaceSelection);

            tableDialog.Close();
        }


        private HtmlElement FindTableElement(HtmlElement element)
        {
            // Climbs Parent links, comparing tag names without regard to case, so a cursor in a TD
            // rises through TR and TBODY to the TABLE. The climb gives up at the html root or at a
            // null parent.
            return element is null ? null : element.TagName.ToLowerInvariant() == "html" ? null : element.TagName.ToLower() == "table" ? element : FindTableElement(element.Parent);
        }

        protected override void Dispose(bool disposing)
        {
            try
            {
                if (disposing && components != null)
                    components.Dispose();
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        /// <summary>
        /// Docks the editor to fill an 800x450 client area.
        /// </summary>
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            HtmlEditControl1 = new HTMLEditControl();
            SuspendLayout();
            HtmlEditControl1.BaseURL = null;
            HtmlEditControl1.CleanMSWordHTMLOnPaste = true;
            HtmlEditControl1.CSSText = null;
            HtmlEditControl1.Dock = DockStyle.Fill;
            HtmlEditControl1.DocumentHTML = null;
            HtmlEditControl1.FontsList = null;
            HtmlEditControl1.HiddenButtons = null;
            HtmlEditControl1.ImageStorageLocation = null;
            HtmlEditControl1.InCodeView = false;
            HtmlEditControl1.LanguageFile = null;
            HtmlEditControl1.Location = new Point(0, 0);
            HtmlEditControl1.Name = "HtmlEditControl1";
            HtmlEditControl1.Size = new Size(800, 450);
            HtmlEditControl1.TabIndex = 0;
            HtmlEditControl1.ToolstripImageScalingSize = new Size(16, 16);
            HtmlEditControl1.UseParagraphAsDefault = true;
            AutoScaleDimensions = new SizeF(6f, 13f);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(800, 450);
            Controls.Add(HtmlEditControl1);
            Name = "Form1";
            Text = "Form1";
            ResumeLayout(false);
        }
    }
}
