/*
 * Diagram node for an output point bound to one of C1 through C8. It builds on SeldatixIONode and
 * uses that class's binding field, menu field and shared click handlers. Design mode offers a Bind
 * To submenu of those eight names. Live mode offers Enable, or Disable and Properties, for the
 * bound output. Every lookup reads the digit after 'C' and adds 10, so the node addresses Outputs
 * 10 to 17 of the document's first controller, the same slots IODataLabel opens for C1 to C8.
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
    public class Seldatix420OutputNode : SeldatixIONode
    {
        public Seldatix420OutputNode()
        {
        }

        /// <summary>
        /// Palette views get only Delete, while AquaView documents get either the binding menu or
        /// the live menu. The menu is shown on every path, so a live node with no binding or any
        /// other kind of view shows it with no items. The method always returns true.
        /// </summary>
        public override bool OnContextClick(GoInputEventArgs evt, GoView view)
        {
            cMenu = new GoContextMenu(view);
            MenuItem menu = null;
            MenuItem subMenu = null;


            if (view is GoPalette)
            {
                menu = new MenuItem("Delete");
                menu.Click += new EventHandler(Delete_Click);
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

                    // Loops over the characters '1' to '8' and prefixes "C", giving C1 to C8; the
                    // item equal to the current binding is checked.
                    for (char _char = '1'; _char <= '8'; _char++)
                    {
                        subMenu = new MenuItem("C" + _char.ToString());
                        if (("C" + _char.ToString()) == ioBinding) subMenu.Checked = true;
                        subMenu.Click += new EventHandler(Binding_Click);
                        menu.MenuItems.Add(subMenu);
                    }
                    //End Bind To Menu
                }
                else if (ioBinding != "" && ioBinding != "None") // In Live Mode
                {
                    Controller.Controller currentController = (Controller.Controller)((AquaDoc)this.Document).Controllers[0];
                    Controller.IO currentInput = null;

                    if (ioBinding.Length > 0)
                    {
                        // ioBinding[1] − 49 turns the digit after 'C' into 0–7, and adding 10
                        // passes the ten relay outputs: "C1" → 10, "C8" → 17.
                        currentInput = (Controller.IO)currentController.Outputs[ioBinding[1] - 49 + 10];

                        // A null or disabled output offers Enable alone. An enabled one offers
                        // Disable and Properties with a separator between them.
                        if ((currentInput != null) && currentInput.Enabled)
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
        /// Uses the same C-digit lookup as the menu, so "C3" → Outputs[12]. It asks the first
        /// controller to enable that output and shows a success or failure box depending on what
        /// EnableIO returns.
        /// </summary>
        protected void Enable(object sender, EventArgs e)
        {
            AquaDoc doc = (AquaDoc)this.Document;
            Controller.Controller controller = (Controller.Controller)doc.Controllers[0];
            Controller.IO io = (Controller.IO)controller.Outputs[ioBinding[1] - 49 + 10];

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
        /// Same Outputs lookup as Enable. A false result from DisableIO gives the exclamation box
        /// instead of the success notice.
        /// </summary>
        protected void Disable(object sender, EventArgs e)
        {
            AquaDoc doc = (AquaDoc)this.Document;
            Controller.Controller controller = (Controller.Controller)doc.Controllers[0];
            Controller.IO io = (Controller.IO)controller.Outputs[ioBinding[1] - 49 + 10];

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
