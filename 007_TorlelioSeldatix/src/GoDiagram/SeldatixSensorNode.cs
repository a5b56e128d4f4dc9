/*
 * Gives a sensor node a right-click menu that binds it to one of the controller inputs lettered A
 * to N. In a live document it lets the user enable or disable that input. On a palette the menu
 * offers only Delete. The binding is resolved as Inputs[first letter - 'A'] on the document's
 * first controller, in OnContextClick, Enable and Disable alike.
 */
namespace Torlelio.Seldatix.GoDiagram
{
    using Northwoods.Go;
    using System;
    using System.Windows.Forms;

    [Serializable]
    public class SeldatixSensorNode : SeldatixIONode
    {
        public SeldatixSensorNode()
        {
        }

        /// <summary>
        /// Recreates the menu on each right-click so that it matches the document's live state and
        /// the current binding.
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
                AquaDoc document = (AquaDoc)view.Document;
                // Design mode: the submenu holds None plus 14 letters and checks the entry equal
                // to ioBinding.
                if (!document.IsLive)
                {
                    item = new MenuItem("Bind To");
                    cMenu.MenuItems.Add(item);
                    item2 = new MenuItem("None");
                    if (ioBinding == "None")
                    {
                        item2.Checked = true;
                    }
                    item2.Click += new EventHandler(Binding_Click);
                    item.MenuItems.Add(item2);
                    // Stopping at 'N' keeps this range apart from the O to Z letters that the
                    // meter node offers.
                    for (char ch = 'A'; ch <= 'N'; ch = (char)(ch + '\x0001'))
                    {
                        item2 = new MenuItem(ch.ToString());
                        if (ch.ToString() == ioBinding)
                        {
                            item2.Checked = true;
                        }
                        item2.Click += new EventHandler(Binding_Click);
                        item.MenuItems.Add(item2);
                    }
                }
                else if (ioBinding != "" && ioBinding != "None")
                {
                    // Reached in live mode only when ioBinding is neither empty nor "None"; only
                    // the first controller is consulted.
                    Torlelio.Seldatix.Controller.Controller controller = (Torlelio.Seldatix.Controller.Controller)((AquaDoc)base.Document).Controllers[0];
                    Torlelio.Seldatix.Controller.IO element = null;
                    // For example, "A" maps to Inputs[0] and "N" maps to Inputs[13].
                    element = (Torlelio.Seldatix.Controller.IO)controller.Inputs[ioBinding[0] - 'A'];
                    // An enabled input offers Disable, a separator and Properties; otherwise only
                    // Enable is listed.
                    if ((element != null) && element.Enabled)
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
            // Shown at the click point even when empty, such as in live mode with no binding; true
            // is returned in every case.
            cMenu.Show(view, evt.ViewPoint);
            return true;
        }

        /// <summary>
        /// Reached only through the live menu, after the binding has been checked as non-empty.
        /// </summary>
        protected void Enable(object sender, EventArgs e)
        {
            AquaDoc document = (AquaDoc)base.Document;
            Torlelio.Seldatix.Controller.Controller controller = (Torlelio.Seldatix.Controller.Controller)document.Controllers[0];
            Torlelio.Seldatix.Controller.IO obj2 = (Torlelio.Seldatix.Controller.IO)controller.Inputs[ioBinding[0] - 'A'];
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
        /// Uses the same input lookup as Enable and reports whether the controller agreed to
        /// disable it.
        /// </summary>
        protected void Disable(object sender, EventArgs e)
        {
            AquaDoc document = (AquaDoc)base.Document;
            Torlelio.Seldatix.Controller.Controller controller = (Torlelio.Seldatix.Controller.Controller)document.Controllers[0];
            Torlelio.Seldatix.Controller.IO obj2 = (Torlelio.Seldatix.Controller.IO)controller.Inputs[ioBinding[0] - 'A'];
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
