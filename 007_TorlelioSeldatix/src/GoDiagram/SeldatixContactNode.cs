/*
 * Diagram node for a contact input bound to one of the letters O to Z. It builds on SeldatixIONode
 * and uses that class's binding field, menu field and shared click handlers. In design mode a
 * right-click offers Bind To with those twelve letters. In live mode an enabled input offers
 * Disable, Toggle the Digital Input Type and Properties, while a disabled one offers Enable.
 * Enable, Disable and the toggle all find the input by subtracting 'A' from the binding's first
 * character on the document's first controller, so O to Z address Inputs 14 to 25.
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
    public class SeldatixContactNode : SeldatixIONode
    {
        public SeldatixContactNode()
        {
        }

        /// <summary>
        /// Finds the input from the binding letter ("O" → 79 − 65 = 14), asks the first controller
        /// to enable it, and reports whether EnableIO returned true.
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
        /// Same lookup as Enable. A false result from DisableIO gives the exclamation box instead
        /// of the success notice.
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

        /// <summary>
        /// Hands the input to the controller's ToggleDigitalInputType and shows no message, unlike
        /// Enable and Disable. The menu offers this action only while the input is enabled.
        /// </summary>
        protected void ToggleDigitalInputType(object sender, EventArgs e)
        {
            AquaDoc doc = (AquaDoc)this.Document;
            Controller.Controller controller = (Controller.Controller)doc.Controllers[0];
            Controller.Input input = (Controller.Input)controller.Inputs[ioBinding[0] - 65];

            controller.ToggleDigitalInputType(input);
        }

        /// <summary>
        /// Creates a new menu on each right-click. A palette gets only Delete, while an AquaView
        /// gets the binding menu in design mode or the live menu when bound. The menu is shown on
        /// every path, even with no items, and the method always returns true.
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

                    // O through Z, twelve letters after None; the item matching the current
                    // binding is checked.
                    for (char _char = 'O'; _char <= 'Z'; _char++)
                    {
                        subMenu = new MenuItem(_char.ToString());
                        if (_char.ToString() == ioBinding) subMenu.Checked = true;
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
                        // Same letter-to-index step the handlers use: "Z" → 90 − 65 = 25.
                        currentInput = (Controller.IO)currentController.Inputs[ioBinding[0] - 65];

                        // An enabled input gets three actions split by two separators; a null or
                        // disabled one gets Enable alone.
                        if ((currentInput != null) && currentInput.Enabled)
                        {
                            menu = new MenuItem("Disable");
                            menu.Click += new EventHandler(Disable);
                            cMenu.MenuItems.Add(menu);

                            menu = new MenuItem("-");
                            cMenu.MenuItems.Add(menu);

                            menu = new MenuItem("Toggle the Digital Input Type");
                            menu.Click += new EventHandler(ToggleDigitalInputType);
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
    }
}
