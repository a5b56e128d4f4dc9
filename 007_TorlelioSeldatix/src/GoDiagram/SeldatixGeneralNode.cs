/*
 * Gives a diagram node a right-click menu that binds it to one controller input or output and then
 * enables or disables that I/O. On a palette the menu offers only Delete. In an AquaView whose
 * document is not live, it offers a "Bind To" submenu that writes the choice into ioBinding
 * through Binding_Click. In a live document it turns ioBinding back into a slot on the document's
 * first controller and offers Enable, or Disable plus Properties. The same text-to-slot mapping is
 * repeated in OnContextClick, Enable and Disable, so all three must change together.
 */
namespace Torlelio.Seldatix.GoDiagram
{
    using Northwoods.Go;
    using System;
    using System.Windows.Forms;

    [Serializable]
    public class SeldatixGeneralNode : SeldatixIONode
    {
        public SeldatixGeneralNode()
        {
        }

        /// <summary>
        /// Rebuilds the menu on every right-click, so the checked binding and the Enable/Disable
        /// choice always reflect the current state.
        /// </summary>
        public override bool OnContextClick(GoInputEventArgs evt, GoView view)
        {
            // The menu is stored in the inherited cMenu field and replaces whatever menu an
            // earlier click left there.
            cMenu = new GoContextMenu(view);
            MenuItem item = null;
            MenuItem item2 = null;
            // Any other kind of view that is neither a palette nor an AquaView gets an empty menu.
            if (view is GoPalette)
            {
                item = new MenuItem("Delete");
                item.Click += new EventHandler(Delete_Click);
                cMenu.MenuItems.Add(item);
            }
            else if (view is AquaView)
            {
                AquaDoc document = (AquaDoc)view.Document;
                // Design mode: the submenu has 45 entries, in the order None, A–Z, 1–9, 10, C1–C8,
                // and only the entry equal to ioBinding is checked.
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
                    // Letters stand for inputs; each letter's text becomes the binding value when
                    // clicked.
                    for (char ch = 'A'; ch <= 'Z'; ch = (char)(ch + '\x0001'))
                    {
                        item2 = new MenuItem(ch.ToString());
                        if (ch.ToString() == ioBinding)
                        {
                            item2.Checked = true;
                        }
                        item2.Click += new EventHandler(Binding_Click);
                        item.MenuItems.Add(item2);
                    }
                    // The single digits name outputs 1 to 9.
                    for (char ch2 = '1'; ch2 <= '9'; ch2 = (char)(ch2 + '\x0001'))
                    {
                        item2 = new MenuItem(ch2.ToString());
                        if (ch2.ToString() == ioBinding)
                        {
                            item2.Checked = true;
                        }
                        item2.Click += new EventHandler(Binding_Click);
                        item.MenuItems.Add(item2);
                    }
                    // Output 10 is added on its own because a one-character loop cannot produce a
                    // two-digit label.
                    item2 = new MenuItem("10");
                    if ("10" == ioBinding)
                    {
                        item2.Checked = true;
                    }
                    item2.Click += new EventHandler(Binding_Click);
                    item.MenuItems.Add(item2);
                    // C1 to C8 name the outputs that follow output 10.
                    for (char ch3 = '1'; ch3 <= '8'; ch3 = (char)(ch3 + '\x0001'))
                    {
                        item2 = new MenuItem("C" + ch3);
                        if (("C" + ch3) == ioBinding)
                        {
                            item2.Checked = true;
                        }
                        item2.Click += new EventHandler(Binding_Click);
                        item.MenuItems.Add(item2);
                    }
                }
                else if (ioBinding != "" && ioBinding != "None")
                {
                    // Only the first controller is used. The guard above keeps char.IsNumber from
                    // reading index 0 of an empty string.
                    Torlelio.Seldatix.Controller.Controller controller = (Torlelio.Seldatix.Controller.Controller)((AquaDoc)base.Document).Controllers[0];
                    Torlelio.Seldatix.Controller.IO element = null;
                    // Test order matters: "C1" fails the digit test and reaches the length check,
                    // while "10" passes the digit test first and is read as output 10.
                    if (char.IsNumber(ioBinding, 0))
                    {
                        // Numeric labels are 1-based: "1" maps to Outputs[0] and "10" maps to
                        // Outputs[9].
                        element = (Torlelio.Seldatix.Controller.IO)controller.Outputs[Convert.ToInt32(ioBinding) - 1];
                    }
                    else if (ioBinding.Length == 2)
                    {
                        // For example, "C3" maps to ('3' - '1') + 10 = 12, so C1 to C8 cover
                        // Outputs[10] to Outputs[17].
                        element = (Torlelio.Seldatix.Controller.IO)controller.Outputs[(ioBinding[1] - '1') + 10];
                    }
                    else
                    {
                        // Any other label is treated as a letter: "A" maps to Inputs[0] and "Z"
                        // maps to Inputs[25].
                        element = (Torlelio.Seldatix.Controller.IO)controller.Inputs[ioBinding[0] - 'A'];
                    }
                    // An enabled slot offers Disable and Properties. A slot that is disabled, or
                    // whose list entry is null, offers only Enable.
                    if ((element != null) && element.Enabled)
                    {
                        item = new MenuItem("Disable");
                        item.Click += new EventHandler(Disable);
                        cMenu.MenuItems.Add(item);
                        // In a WinForms menu, a "-" caption draws a separator line.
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
            // The menu is shown even when empty, for example in live mode with no binding, and the
            // click is always reported as handled.
            cMenu.Show(view, evt.ViewPoint);
            return true;
        }

        /// <summary>
        /// Reached only from the live-mode menu, which is offered only for a non-empty binding. It
        /// resolves the same slot as OnContextClick.
        /// </summary>
        protected void Enable(object sender, EventArgs e)
        {
            AquaDoc document = (AquaDoc)base.Document;
            Torlelio.Seldatix.Controller.Controller controller = (Torlelio.Seldatix.Controller.Controller)document.Controllers[0];
            Torlelio.Seldatix.Controller.IO io = null;
            if (char.IsNumber(ioBinding, 0))
            {
                io = (Torlelio.Seldatix.Controller.IO)controller.Outputs[Convert.ToInt32(ioBinding) - 1];
            }
            else if (ioBinding.Length == 2)
            {
                io = (Torlelio.Seldatix.Controller.IO)controller.Outputs[(ioBinding[1] - '1') + 10];
            }
            else
            {
                io = (Torlelio.Seldatix.Controller.IO)controller.Inputs[ioBinding[0] - 'A'];
            }
            // The controller decides whether enabling succeeds; its boolean result only selects
            // which message box appears.
            if (controller.EnableIO(io))
            {
                MessageBox.Show("I/O was successfully enabled.", "Enable I/O", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
            }
            else
            {
                MessageBox.Show("I/O could not be enabled.", "Enable I/O", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Resolves the bound slot exactly as Enable does, then asks the controller to release it.
        /// </summary>
        protected void Disable(object sender, EventArgs e)
        {
            AquaDoc document = (AquaDoc)base.Document;
            Torlelio.Seldatix.Controller.Controller controller = (Torlelio.Seldatix.Controller.Controller)document.Controllers[0];
            Torlelio.Seldatix.Controller.IO io = null;
            if (char.IsNumber(ioBinding, 0))
            {
                io = (Torlelio.Seldatix.Controller.IO)controller.Outputs[Convert.ToInt32(ioBinding) - 1];
            }
            else if (ioBinding.Length == 2)
            {
                io = (Torlelio.Seldatix.Controller.IO)controller.Outputs[(ioBinding[1] - '1') + 10];
            }
            else
            {
                io = (Torlelio.Seldatix.Controller.IO)controller.Inputs[ioBinding[0] - 'A'];
            }
            // A false result is shown as an error, and the message suggests that another I/O
            // depends on this one.
            if (controller.DisableIO(io))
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
