/*
 * Gives a meter node a right-click menu that can bind it only to the controller inputs lettered O
 * to Z. In a live document it also lets the user enable or disable that input and toggle its
 * digital input type. On a palette the menu offers only Delete. Enable, Disable and
 * ToggleDigitalInputType each resolve ioBinding on their own, through Inputs[first letter - 'A']
 * on the document's first controller.
 */
namespace Torlelio.Seldatix.GoDiagram
{
    using Northwoods.Go;
    using System;
    using System.Windows.Forms;

    [Serializable]
    public class SeldatixMeterNode : SeldatixIONode
    {
        public SeldatixMeterNode()
        {
        }

        /// <summary>
        /// Reached only from the live-mode menu, which is offered only for a non-empty binding
        /// other than "None".
        /// </summary>
        protected void Enable(object sender, EventArgs e)
        {
            AquaDoc document = (AquaDoc)base.Document;
            Torlelio.Seldatix.Controller.Controller controller = (Torlelio.Seldatix.Controller.Controller)document.Controllers[0];
            // Only the first character counts: "O" maps to Inputs[14] and "Z" maps to Inputs[25].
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
        /// Resolves the same input as Enable and reports the controller's boolean result in a
        /// message box.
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

        /// <summary>
        /// Offered only while the input is enabled. The controller's return value is ignored, so
        /// the user gets no confirmation.
        /// </summary>
        protected void ToggleDigitalInputType(object sender, EventArgs e)
        {
            AquaDoc document = (AquaDoc)base.Document;
            Torlelio.Seldatix.Controller.Controller controller = (Torlelio.Seldatix.Controller.Controller)document.Controllers[0];
            // The entry is cast to Input rather than IO, because the toggle works on the input
            // type itself.
            Torlelio.Seldatix.Controller.Input input = (Torlelio.Seldatix.Controller.Input)controller.Inputs[ioBinding[0] - 'A'];
            controller.ToggleDigitalInputType(input);
        }

        /// <summary>
        /// Builds a new menu on every right-click; other view types get an empty menu.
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
                // The live branch is tested first here, the reverse of the order used in the
                // general and sensor nodes.
                if (document.IsLive)
                {
                    // Without a binding, the live menu stays empty but is still shown.
                    if (ioBinding != "" && ioBinding != "None")
                    {
                        Torlelio.Seldatix.Controller.Controller controller = (Torlelio.Seldatix.Controller.Controller)((AquaDoc)base.Document).Controllers[0];
                        Torlelio.Seldatix.Controller.IO io = null;
                        // Only the first character of the binding is used as the input index.
                        io = (Torlelio.Seldatix.Controller.IO)controller.Inputs[ioBinding[0] - 'A'];
                        // An enabled input offers Disable, the type toggle and Properties,
                        // separated by "-" lines. Otherwise only Enable is offered.
                        if ((io != null) && io.Enabled)
                        {
                            item = new MenuItem("Disable");
                            item.Click += new EventHandler(Disable);
                            cMenu.MenuItems.Add(item);
                            item = new MenuItem("-");
                            cMenu.MenuItems.Add(item);
                            item = new MenuItem("Toggle the Digital Input Type");
                            item.Click += new EventHandler(ToggleDigitalInputType);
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
                    // Design mode: the submenu lists None plus the 12 letters O to Z, and checks
                    // the entry equal to ioBinding.
                    item = new MenuItem("Bind To");
                    cMenu.MenuItems.Add(item);
                    item2 = new MenuItem("None");
                    if (ioBinding == "None")
                    {
                        item2.Checked = true;
                    }
                    item2.Click += new EventHandler(Binding_Click);
                    item.MenuItems.Add(item2);
                    // Starting at 'O' leaves the letters A to N free for the sensor node's range.
                    for (char ch = 'O'; ch <= 'Z'; ch = (char)(ch + '\x0001'))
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
            }
            // Shown at the click point; true is returned in every branch.
            cMenu.Show(view, evt.ViewPoint);
            return true;
        }
    }
}
