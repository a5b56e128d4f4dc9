/*
 * Sets up a GoPalette with an "Import Image..." right-click entry and an unsorted layout on a 100
 * by 80 line grid. That entry opens a dialog given this palette, and only an OK result saves the
 * palette through a new diagram manager.
 */
using System;
using System.Windows.Forms;

using Northwoods.Go;

namespace Torlelio.Seldatix.GoDiagram
{
    public class SeldatixGoPalette : GoPalette
    {
        private ContextMenu contextMenuPalette;

        public SeldatixGoPalette()
        {
            // This call must come first, because contextMenuPalette stays null until it creates
            // the menu that is assigned and filled below.
            InitializeComponent();

            ContextMenu = contextMenuPalette;
            MenuItem importImage = new MenuItem("Import Image...");
            importImage.Click += new EventHandler(ImportImage_Click);
            contextMenuPalette.MenuItems.Add(importImage);

            // Items keep the order they were added in rather than being sorted.
            this.Sorting = SortOrder.None;

            this.GridCellSize = new System.Drawing.SizeF(100f, 80f);
            this.BackColor = System.Drawing.Color.AliceBlue;
            this.GridStyle = GoViewGridStyle.Line;
            this.GridOrigin = new System.Drawing.PointF(0f, 0f);
            this.GridMajorLineColor = System.Drawing.Color.Black;
        }

        private void InitializeComponent()
        {
            this.contextMenuPalette = new System.Windows.Forms.ContextMenu();
        }

        public override string ToString()
        {
            return this.Text;
        }

        public GoDocument GoDocument
        {
            get { return Document; }
        }

        private void ImportImage_Click(object sender, EventArgs e)
        {
            Forms.LiveViewEditorAddToPalette addToPalette = new Forms.LiveViewEditorAddToPalette(this);
            DialogResult result = addToPalette.ShowDialog();
            if (result == DialogResult.OK)
            {
                // Save the library
                SeldatixGoDiagramManager diagramManager = new SeldatixGoDiagramManager();
                // Cancelling the dialog skips this step, so nothing is saved.
                diagramManager.SavePalette(this);
            }
        }
    }
}
