/*
 * Diagram node for an input point bound to one of the letters A to N. It builds on SeldatixIONode
 * and uses that class's binding field, menu field and shared click handlers. A right-click on a
 * palette offers only Delete. In an editable document it offers a Bind To submenu, and in a live
 * document with a binding it offers Enable, or Disable and Properties, depending on the input's
 * Enabled flag. Enable and Disable look up the same input by letter on the document's first
 * controller and report the controller's true or false result in a message box.
 */
using System;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Drawing.Printing;
using System.Drawing.Drawing2D;
using Northwoods.Go;
using Northwoods.Go.Demo;

using Torlelio.Seldatix.Controller;
using Torlelio.Seldatix.Forms;
namespace Torlelio.Seldatix.GoDiagram
{
    [Serializable()]
    public class Seldatix420InputNode : SeldatixIONode
    {
        public Seldatix420InputNode()
        {
        }

        /// <summary>
        /// Creates a new menu on every right-click and shows it on every path. A live node with no
        /// binding, or a view that is neither a palette nor an AquaView, therefore gets a menu with
        /// no items. The method always returns true.
        /// </summary>
        public override bool OnContextClick(GoInputEventArgs evt, GoView view)
        {
            cMenu = new GoContextMenu(view);
            MenuItem menu = null;
            MenuItem subMenu = null;

            if (view is GoPalette)
            {
                menu = new MenuItem("Delete");
                menu.Click += new EventHandler (Delete_Click);
                cMenu.MenuItems.Add(menu);
            }
            else if (view is AquaView)
            {
                AquaView aView = (AquaView)view;
                AquaDoc aDoc = (AquaDoc)aView.Document;

                if (!(aDoc.IsLive)) //  not in Live Mode
                {
                    //Add the Bind To menu
                    menu = new MenuItem("Bind To");
                    cMenu.MenuItems.Add(menu);

                    subMenu = new MenuItem("None");
                    if (ioBinding == "None") subMenu.Checked = true;
                    subMenu.Click += new EventHandler(Binding_Click);
                    menu.MenuItems.Add(subMenu);

                    // Offers A through N, fourteen letters after None; the item matching the
                    // current binding is checked.
                    for (char _char = 'A'; _char <= 'N'; _char++)
                    {
                        subMenu = new MenuItem( _char.ToString() );
                        if (_char.ToString() == ioBinding) subMenu.Checked = true;
                        subMenu.Click += new EventHandler(Binding_Click);
                        menu.MenuItems.Add(subMenu);
                    }
                    //End Bind To Menu
                }
                else if (ioBinding != "" && ioBinding != "None") // In Live Mode
                {
                    Controller.Controller currentController = (Torlelio.Seldatix.Controller.Controller)((AquaDoc)this.Document).Controllers[0];
                    Controller.IO currentInput = null;

                    if (ioBinding.Length > 0)
                    {
                        // The first character minus 'A' gives the input index, so "A" is 0 and "N"
                        // is 13.
                        currentInput = (Controller.IO)currentController.Inputs[ioBinding[0] - 65];

                        // An input that is null or disabled offers Enable alone. An enabled one
                        // offers Disable and Properties, split by a separator.
                        if((currentInput != null) && currentInput.Enabled)
                        {
                            menu = new MenuItem("Disable");
                            menu.Click += new EventHandler(Disable);
                            cMenu.MenuItems.Add(menu);

                            menu = new MenuItem("-");
                            cMenu.MenuItems.Add(menu);

                            menu = new MenuItem("Properties");
                            menu.Click += new EventHandler(Properties_Click);
                            cMenu.MenuItems.Add(menu);
                        }
                        else
                        {
                            menu = new MenuItem("Enable");
                            menu.Click += new EventHandler(Enable);
                            cMenu.MenuItems.Add(menu);
                        }
                    }
                }
            }

            cMenu.Show(view, evt.ViewPoint);

            return true;
        }

        /// <summary>
        /// Maps the binding letter to an input index the same way the menu does ("C" → 67 − 65 =
        /// 2), asks the first controller to enable that input, and reports whether EnableIO
        /// returned true.
        /// </summary>
        protected void Enable(object sender, EventArgs e)
        {
            AquaDoc doc = (AquaDoc)this.Document;
            Controller.Controller controller = (Controller.Controller)doc.Controllers[0];
            Controller.IO io = (Controller.IO)controller.Inputs[ioBinding[0] - 65];

            if (controller.EnableIO(io))
            {
                System.Windows.Forms.MessageBox.Show("I/O was successfully enabled.", "Enable I/O",
                                                        System.Windows.Forms.MessageBoxButtons.OK, 
                                                        System.Windows.Forms.MessageBoxIcon.Asterisk);
            }
            else
            {
                System.Windows.Forms.MessageBox.Show("I/O could not be enabled.", "Enable I/O",
                                        System.Windows.Forms.MessageBoxButtons.OK,
                                        System.Windows.Forms.MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Uses the same lookup as Enable. A false result from DisableIO brings up a warning
        /// instead of the success notice.
        /// </summary>
        protected void Disable(object sender, EventArgs e)
        {
            AquaDoc doc = (AquaDoc)this.Document;
            Controller.Controller controller = (Controller.Controller)doc.Controllers[0];
            Controller.IO io = (Controller.IO)controller.Inputs[ioBinding[0] - 65];

            if (controller.DisableIO(io))
            {
                System.Windows.Forms.MessageBox.Show("I/O was successfully disabled.", "Disable I/O",
                                                        System.Windows.Forms.MessageBoxButtons.OK,
                                                        System.Windows.Forms.MessageBoxIcon.Asterisk);
            }
            else
            {
                System.Windows.Forms.MessageBox.Show("I/O could not be disabled.\r\nMost probable cause, the I/O is in use by another I/O.", "Disable I/O",
                                        System.Windows.Forms.MessageBoxButtons.OK,
                                        System.Windows.Forms.MessageBoxIcon.Exclamation);
            }
        }
    }
}
