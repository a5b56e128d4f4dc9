/*
 * Gives a relay node a right-click menu that binds it to one of the controller outputs numbered 1
 * to 10. In a live document it lets the user enable or disable that output. On a palette the menu
 * offers only Delete. OnContextClick, Enable and Disable each turn ioBinding into Outputs[number -
 * 1] on the document's first controller. For that reason, the binding text must stay a plain
 * integer for all three methods to work.
 */
namespace Torlelio.Seldatix.GoDiagram
{
    using Northwoods.Go;
    using System;
    using System.Windows.Forms;

    [Serializable]
    public class SeldatixRelayNode : SeldatixIONode
    {
        public SeldatixRelayNode()
        {
        }

        /// <summary>
        /// Builds a fresh menu per right-click from the document's live state and the current
        /// ioBinding.
        /// </summary>
        public override bool OnContextClick(GoInputEventArgs evt, GoView view)
        {
            cMenu = new GoContextMenu(view);
            MenuItem item = null;
            MenuItem item2 = null;
            if (view is GoPalette)
            {
                item = new MenuItem("Delete");
                item.Click += new EventHandler(Delete_Click);
                cMenu.MenuItems.Add(item);
            }
            else if (view is AquaView)
            {
                AquaDoc document = (AquaDoc)((AquaView)view).Document;
                if (document.IsLive)
                {
                    // Only a real binding gets a live menu; "None" or an empty binding leaves it
                    // empty.
                    if (ioBinding != "" && ioBinding != "None")
                    {
                        Torlelio.Seldatix.Controller.Controller controller = (Torlelio.Seldatix.Controller.Controller)((AquaDoc)base.Document).Controllers[0];
                        Torlelio.Seldatix.Controller.IO io = null;
                        // The binding must parse as an integer; anything else makes
                        // Convert.ToInt32 throw.
                        io = (Torlelio.Seldatix.Controller.IO)controller.Outputs[Convert.ToInt32(ioBinding) - 1];
                        // An enabled output offers Disable and Properties; a disabled or null
                        // entry offers only Enable.
                        if ((io != null) && io.Enabled)
                        {
                            item = new MenuItem("Disable");
                            item.Click += new EventHandler(Disable);
                            cMenu.MenuItems.Add(item);
                            item = new MenuItem("-");
                            cMenu.MenuItems.Add(item);
                            item = new MenuItem("Properties");
                            item.Click += new EventHandler(Properties_Click);
                            cMenu.MenuItems.Add(item);
                        }
                        else
                        {
                            item = new MenuItem("Enable");
                            item.Click += new EventHandler(Enable);
                            cMenu.MenuItems.Add(item);
                        }
                    }
                }
                else
                {
                    // Design mode: the submenu holds None, 1 to 9 and 10, eleven entries in all,
                    // and checks the one equal to ioBinding.
                    item = new MenuItem("Bind To");
                    cMenu.MenuItems.Add(item);
                    item2 = new MenuItem("None");
                    if (ioBinding == "None")
                    {
                        item2.Checked = true;
                    }
                    item2.Click += new EventHandler(Binding_Click);
                    item.MenuItems.Add(item2);
                    // The loop runs over single characters, so it yields the labels "1" to "9"
                    // only.
                    for (char ch = '1'; ch <= '9'; ch = (char)(ch + '\x0001'))
                    {
                        item2 = new MenuItem(ch.ToString());
                        if (ch.ToString() == ioBinding)
                        {
                            item2.Checked = true;
                        }
                        item2.Click += new EventHandler(Binding_Click);
                        item.MenuItems.Add(item2);
                    }
                    // "10" is appended separately and maps to Outputs[9].
                    item2 = new MenuItem("10");
                    if ("10" == ioBinding)
                    {
                        item2.Checked = true;
                    }
                    item2.Click += new EventHandler(Binding_Click);
                    item.MenuItems.Add(item2);
                }
            }
            // The menu appears at the click position, even when it is empty, and the click is
            // reported as handled.
            cMenu.Show(view, evt.ViewPoint);
            return true;
        }

        /// <summary>
        /// Called from the live menu only, where the binding has already been checked as non-empty.
        /// </summary>
        protected void Enable(object sender, EventArgs e)
        {
            AquaDoc document = (AquaDoc)base.Document;
            Torlelio.Seldatix.Controller.Controller controller = (Torlelio.Seldatix.Controller.Controller)document.Controllers[0];
            // The index is 1-based: "1" maps to Outputs[0] and "10" maps to Outputs[9].
            Torlelio.Seldatix.Controller.IO obj2 = (Torlelio.Seldatix.Controller.IO)controller.Outputs[Convert.ToInt32(ioBinding) - 1];
            if (controller.EnableIO(obj2))
            {
                MessageBox.Show("I/O was successfully enabled.", "Enable I/O", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            else
            {
                MessageBox.Show("I/O could not be enabled.", "Enable I/O", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Resolves the same output as Enable; a false result from DisableIO is shown as an error
        /// message.
        /// </summary>
        protected void Disable(object sender, EventArgs e)
        {
            AquaDoc document = (AquaDoc)base.Document;
            Torlelio.Seldatix.Controller.Controller controller = (Torlelio.Seldatix.Controller.Controller)document.Controllers[0];
            Torlelio.Seldatix.Controller.IO obj2 = (Torlelio.Seldatix.Controller.IO)controller.Outputs[Convert.ToInt32(ioBinding) - 1];
            if (controller.DisableIO(obj2))
            {
                MessageBox.Show("I/O was successfully disabled.", "Disable I/O", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            else
            {
                MessageBox.Show("I/O could not be disabled.\r\nMost probable cause, the I/O is in use by another I/O.", "Disable I/O", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }
    }
}
