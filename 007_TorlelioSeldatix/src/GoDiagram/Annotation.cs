/*
 * Adds a user-editable text comment to the diagram, styled through a right-click menu.
 * OnContextClick builds the menu each time it is called and wires its items to three handlers.
 * Each handler opens a standard WinForms dialog that starts from the current value and writes the
 * new value back only on OK. The handlers change the label's font, the label's text colour, or the
 * fill brush of the rectangle drawn behind it.
 */
using Northwoods.Go;
using System.Drawing;
using System.Windows.Forms;
using System;

namespace Torlelio.Seldatix.GoDiagram
{
    [Serializable]
    public class Annotation : GoComment {
        public Annotation(string text): base() {
            this.Text = text;
        }
        
        /// <summary>
        /// The "Color" item has no handler of its own and only holds the Text and Background
        /// sub-items. A menu item whose text is "-" is drawn by WinForms as a separator line.
        /// </summary>
        public override bool OnContextClick(GoInputEventArgs evt, GoView view) {
            GoContextMenu menu = new GoContextMenu(view);
            
            MenuItem m = new MenuItem("Font");
            m.Click += new System.EventHandler(this.Font_Click);
            menu.MenuItems.Add(m);

            m = new MenuItem("-");
            menu.MenuItems.Add(m);

            m = new MenuItem("Color");
            menu.MenuItems.Add(m);
            
            MenuItem n = new MenuItem("Text");
            n.Click += new System.EventHandler(this.Text_Click);
            m.MenuItems.Add(n);
            
            n = new MenuItem("Background");
            n.Click += new System.EventHandler(this.Background_Click);
            m.MenuItems.Add(n);
            
            menu.Show(view, evt.ViewPoint);
            return false;
        }
        
        private void Font_Click(object sender, System.EventArgs e) {
            FontDialog fontDialog = new FontDialog();
            fontDialog.Font = (Font) this.Label.Font;
            DialogResult result = fontDialog.ShowDialog();
            if (result == DialogResult.OK) this.Label.Font = (Font) fontDialog.Font;
        }
        
        private void Text_Click(object sender, System.EventArgs e) {
            ColorDialog colorDialog = new ColorDialog();
            colorDialog.Color = (Color) this.Label.TextColor;
            DialogResult result = colorDialog.ShowDialog();
            if (result == DialogResult.OK) this.Label.TextColor = colorDialog.Color;
        }
        
        private void Background_Click(object sender, System.EventArgs e) {
            // This assumes Background is a GoRectangle filled with a SolidBrush, as
            // AquaView.AddAnnotation_Click sets up with Brushes.WhiteSmoke. A new SolidBrush is
            // assigned instead of changing backBrush.Color, so a shared system brush like
            // WhiteSmoke is never modified.
            GoRectangle back = this.Background as GoRectangle;
            ColorDialog colorDialog = new ColorDialog();
            SolidBrush backBrush = (SolidBrush)back.Brush;
            colorDialog.Color = backBrush.Color;
            DialogResult result = colorDialog.ShowDialog();
            if (result == DialogResult.OK) back.Brush = new SolidBrush( colorDialog.Color);
        }
    }
}
