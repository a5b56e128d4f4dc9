/*
 * Diagram comment label that can be tied to one controller I/O point. It stores that point as a
 * binding string such as "A", "7" or "C3" and shows placeholder text chosen by that binding.
 * Outside live mode, a right-click offers clipboard editing plus a Bind To menu whose clicked item
 * text becomes the binding. In live mode, a right-click or double-click opens the properties
 * dialog that matches the bound point. OpenPropertiesDialog turns the binding string into an index
 * into the first controller's Inputs or Outputs list, and each dialog's changed event calls
 * EndUpdate on the object that dialog edited.
 */
using System;
using System.Windows.Forms;
using System.Data.SqlClient;
using System.Drawing;
using System.Drawing.Printing;
using System.Drawing.Drawing2D;
using Northwoods.Go;
using Northwoods.Go.Demo;

using Torlelio.Seldatix.Controller;
using Torlelio.Seldatix.Forms;
namespace Torlelio.Seldatix.GoDiagram
{
    /// <summary>
    /// Serializable together with its binding and description fields; only the context menu field
    /// is excluded.
    /// </summary>
    [Serializable()]
    public class IODataLabel : GoComment
    {
        /// <summary>
        /// Rebuilt on every right-click and read afterwards by the Cut, Copy, Paste and Delete
        /// handlers to reach the view. Because it is not serialized, it is null on a freshly
        /// deserialized label until the next right-click.
        /// </summary>
        [NonSerialized()]
        protected GoContextMenu cMenu;
        /// <summary>
        /// Binding string: "None", a letter A–Z for an input, "1"–"10" for a relay output, or
        /// "C1"–"C8" for a current-loop output. Any other value matches no case in SetText or
        /// OpenPropertiesDialog, so nothing is shown or opened for it.
        /// </summary>
        protected string ioBinding;
        /// <summary>
        /// Free text that is only stored and returned through Description; nothing else in this
        /// class reads it.
        /// </summary>
        protected string description;

        /// <summary>
        /// Starts unbound. The binding is written straight to the field, so SetText does not run
        /// here, and the label keeps whatever text the base constructor gave it until IOBinding is
        /// set or a Bind To item is clicked.
        /// </summary>
        public IODataLabel() : base()
        {
            ioBinding = "None";
            description = "";
            ((GoRectangle)this.Background).Brush = Brushes.White;

            this.Label.FontSize = 7.5f;
        }

        /// <summary>
        /// Opens the properties dialog only for a label in a live document that is not on a
        /// palette. It returns true in every case, including when the AquaDoc cast or the dialog
        /// throws, because the bare catch swallows the exception.
        /// </summary>
        public override bool OnDoubleClick(GoInputEventArgs evt, GoView view)
        {
            try
            {
                if (!(view is GoPalette))
                {
                    AquaDoc doc = (AquaDoc)this.Document;

                    if (doc.IsLive) // If in Live Mode
                    {
                        // Reuses the menu handler, so a double-click on an unbound label ("None")
                        // does nothing.
                        Properties_Click(this, EventArgs.Empty);
                    }
                }

                return true;
            }
            catch
            {
                return true;
            }
        }

        public string Description
        {
            get { return description; }
            set { description = value; }
        }

        /// <summary>
        /// Setting the binding through this property also refreshes the displayed text. An
        /// unrecognised value is still stored, but the text stays as it was.
        /// </summary>
        public string IOBinding
        {
            get { return ioBinding; }
            set
            {
                ioBinding = value;
                SetText();
            }
        }

        /// <summary>
        /// Builds a fresh menu on each right-click. In live mode it holds only Properties. In
        /// design mode it holds Cut, Copy, Paste, Delete, a separator and a Bind To submenu of 45
        /// choices (None, A–Z, 1–10, C1–C8), with the current binding checked. On a palette nothing
        /// is shown, yet the method still returns true.
        /// </summary>
        public override bool OnContextClick(GoInputEventArgs evt, GoView view)
        {
            cMenu = new GoContextMenu(view);
            MenuItem menu = null;
            MenuItem subMenu = null;

            cMenu.MenuItems.Clear();

            if (!(view is GoPalette))
            {
                if (((AquaDoc)Document).IsLive) // If in Live Mode
                {
                    menu = new MenuItem("Properties");
                    menu.Click += new EventHandler(Properties_Click);
                    cMenu.MenuItems.Add(menu);

                    cMenu.Show(view, evt.ViewPoint);
                }
                else // not in live mode
                {
                    menu = new MenuItem("Cut");
                    menu.Click += new EventHandler(Cut_Click);
                    cMenu.MenuItems.Add(menu);

                    menu = new MenuItem("Copy");
                    menu.Click += new EventHandler(Copy_Click);
                    cMenu.MenuItems.Add(menu);

                    menu = new MenuItem("Paste");
                    menu.Click += new EventHandler(Paste_Click);
                    cMenu.MenuItems.Add(menu);

                    menu = new MenuItem("Delete");
                    menu.Click += new EventHandler(Delete_Click);
                    cMenu.MenuItems.Add(menu);

                    // Windows Forms draws a MenuItem whose text is "-" as a separator line.
                    menu = new MenuItem("-");
                    cMenu.MenuItems.Add(menu);

                    // Add the Bind To menu
                    menu = new MenuItem("Bind To ");
                    cMenu.MenuItems.Add(menu);

                    // Every submenu item's text is exactly a binding string, because Bind_Click
                    // copies the clicked item's text into ioBinding.
                    subMenu = new MenuItem( "None" );
                    subMenu.Click += new EventHandler(Bind_Click);
                    menu.MenuItems.Add(subMenu);
                    if (ioBinding == "None") subMenu.Checked = true;

                    for (char c = 'A'; c <= 'Z'; c++)
                    {
                        subMenu = new MenuItem(c.ToString());
                        subMenu.Click += new EventHandler(Bind_Click);
                        menu.MenuItems.Add(subMenu);
                        if (c.ToString() == ioBinding) subMenu.Checked = true;
                    }
                    for (int n = 1; n <= 10; n++)
                    {
                        subMenu = new MenuItem(n.ToString());
                        subMenu.Click += new EventHandler(Bind_Click);
                        menu.MenuItems.Add(subMenu);
                        if (n.ToString() == ioBinding) subMenu.Checked = true;
                    }
                    for (int n = 1; n <= 8; n++)
                    {
                        subMenu = new MenuItem("C" + n.ToString());
                        subMenu.Click += new EventHandler(Bind_Click);
                        menu.MenuItems.Add(subMenu);
                        if ("C" + n.ToString() == ioBinding) subMenu.Checked = true;
                    }
                    // End Bind To Menu

                    cMenu.Show(view, evt.ViewPoint);
                }
            }

            return true;
        }

        /// <summary>
        /// An unbound label has no point to show, so the click is ignored.
        /// </summary>
        private void Properties_Click(object sender, EventArgs e)
        {
            if (ioBinding != "None")
            {
                OpenPropertiesDialog(ioBinding);
            }
        }

        /// <summary>
        /// Maps the binding to a point on the document's first controller and shows a modal dialog
        /// for it. Letters index Inputs from 0, relay numbers index Outputs 0–9, and C1–C8 index
        /// Outputs 10–17. The dialogs receive the point and the controller cast to their Multiflex
        /// types.
        /// </summary>
        private void OpenPropertiesDialog(string ioLocation)
        {
            AquaDoc doc = (AquaDoc)Document;
            Controller.Controller controller = (Controller.Controller)doc.Controllers[0];

            switch (ioLocation)
            {
                case "A":
                case "B":
                case "C":
                case "D":
                case "E":
                case "F":
                case "G":
                case "H":
                case "I":
                case "J":
                case "K":
                case "L":
                case "M":
                case "N":
                case "O":
                case "P":
                case "Q":
                case "R":
                case "S":
                case "T":
                case "U":
                case "V":
                case "W":
                case "X":
                case "Y":
                case "Z":
                    // Subtracting 65 ('A') gives the input index: "A" → 0, "Z" → 25. The input's
                    // Type, not its letter, decides which dialog opens.
                    Input input = (Input)controller.Inputs[ioLocation[0] - 65];
                    switch (input.Type)
                    {
                        // Only the sensor dialog is also handed the full input list. Each dialog
                        // gets an OnChanged handler before ShowDialog, so changes made while it is
                        // open reach the matching EndUpdate call.
                        case Input.InputType.Sensor:
                            {
                                Forms.SensorPropertiesDialog dialog = new Forms.SensorPropertiesDialog((MultiflexSensorInput)input, (Controller.MultiflexSeriesController)controller);
                                dialog.Inputs = controller.Inputs;
                                dialog.OnChanged += new Forms.SensorPropertiesDialog.ChangedEventHandler(SensorPropertiesDialog_OnChanged);
                                dialog.ShowDialog();
                            }
                            return;
                        case Input.InputType.Meter:
                            {
                                Forms.MeterPropertiesDialog dialog = new Forms.MeterPropertiesDialog((MultiflexMeterInput)input, (Controller.MultiflexSeriesController)controller);
                                dialog.OnChanged += new Forms.MeterPropertiesDialog.ChangedEventHandler(MeterPropertiesDialog_OnChanged);
                                dialog.ShowDialog();
                            }
                            return;
                        case Input.InputType.Contact:
                            {
                                Forms.ContactPropertiesDialog dialog = new Forms.ContactPropertiesDialog((MultiflexContactInput)input, (Controller.MultiflexSeriesController)controller);
                                dialog.OnChanged += new Forms.ContactPropertiesDialog.ChangedEventHandler(ContactPropertiesDialog_OnChanged);
                                dialog.ShowDialog();
                            }
                            return;
                        // Input types other than sensor, meter or contact open nothing.
                        default:
                            return;
                    }
                case "1":
                case "2":
                case "3":
                case "4":
                case "5":
                case "6":
                case "7":
                case "8":
                case "9":
                case "10":
                    // '1' is 49, so "1" → 0 through "9" → 8. "10" also starts with '1' and would
                    // give 0, so the next line forces it to 9.
                    int i = ioLocation[0] - 49;
                    if (ioLocation == "10") i = 9;
                    Output output = (Output)controller.Outputs[i];
                    // A disabled output opens no dialog; the method simply returns.
                    if (output.Enabled)
                    {
                        Forms.MultiflexRelayOutputPropertiesForm relayDialog = new Forms.MultiflexRelayOutputPropertiesForm(output);
                        relayDialog.Inputs = controller.Inputs;
                        relayDialog.Outputs = controller.Outputs;
                        relayDialog.Controller = (Controller.MultiflexSeriesController)controller;
                        relayDialog.OnChanged += new MultiflexRelayOutputPropertiesForm.ChangedEventHandler(RelayProperties_OnChanged);
                        relayDialog.ShowDialog();
                    }
                    return;
                case "C1":
                case "C2":
                case "C3":
                case "C4":
                case "C5":
                case "C6":
                case "C7":
                case "C8":
                    // Reuses the output variable from the relay section, since all switch sections
                    // share one scope. The digit after 'C' gives 0–7, and 10 is added to pass the
                    // ten relay slots: "C1" → 10, "C8" → 17.
                    output = (Output)controller.Outputs[ioLocation[1] - 49 + 10];
                    if (output.Enabled)
                    {
                        Forms.MultiflexCurrentLoopOutputPropertiesForm currentLoopDialog = new Forms.MultiflexCurrentLoopOutputPropertiesForm((MultiflexCurrentLoopOutput)output);
                        currentLoopDialog.Inputs = controller.Inputs;
                        currentLoopDialog.Outputs = controller.Outputs;
                        currentLoopDialog.OnChanged += new MultiflexCurrentLoopOutputPropertiesForm.ChangedEventHandler(CurrentLoopOutputProperties_OnChanged);
                        currentLoopDialog.ShowDialog();
                    }
                    return;
            }
        }

        /// <summary>
        /// Each OnChanged handler recovers its dialog from sender and calls EndUpdate on the
        /// sensor, meter, contact, relay or current loop that the dialog edited.
        /// </summary>
        private void SensorPropertiesDialog_OnChanged(object sender, EventArgs e)
        {
            SensorPropertiesDialog propertiesDialog = (SensorPropertiesDialog)sender;

            propertiesDialog.Sensor.EndUpdate();
        }
        private void MeterPropertiesDialog_OnChanged(object sender, EventArgs e)
        {
            MeterPropertiesDialog propertiesDialog = (MeterPropertiesDialog)sender;

            propertiesDialog.Meter.EndUpdate();
        }
        private void ContactPropertiesDialog_OnChanged(object sender, EventArgs e)
        {
            ContactPropertiesDialog propertiesDialog = (ContactPropertiesDialog)sender;

            propertiesDialog.Contact.EndUpdate();
        }
        private void RelayProperties_OnChanged(object sender, EventArgs e)
        {
            MultiflexRelayOutputPropertiesForm propertiesDialog = (MultiflexRelayOutputPropertiesForm)sender;

            propertiesDialog.Relay.EndUpdate();
        }
        private void CurrentLoopOutputProperties_OnChanged(object sender, EventArgs e)
        {
            MultiflexCurrentLoopOutputPropertiesForm propertiesDialog = (MultiflexCurrentLoopOutputPropertiesForm)sender;

            propertiesDialog.CurrentLoop.EndUpdate();
        }

        /// <summary>
        /// Chooses placeholder text by binding group. Letters A–N get a value line, O–Z add a state
        /// line, relays 1–10 show name, control equation, state and status, and C1–C8 show value
        /// and mode. A binding outside these cases leaves Text untouched.
        /// </summary>
        private void SetText()
        {
            switch (ioBinding)
            {
                case "None":
                    this.Text = "I/O\nData\nLabel";
                    break;
                case "A":
                case "B":
                case "C":
                case "D":
                case "E":
                case "F":
                case "G":
                case "H":
                case "I":
                case "J":
                case "K":
                case "L":
                case "M":
                case "N":
                    this.Text = "(" + ioBinding + ")\n<<Value>>";
                    break;
                case "O":
                case "P":
                case "Q":
                case "R":
                case "S":
                case "T":
                case "U":
                case "V":
                case "W":
                case "X":
                case "Y":
                case "Z":
                    this.Text = "(" + ioBinding + ")\n<<Value>>\n<<State>>";
                    break;
                case "1":
                case "2":
                case "3":
                case "4":
                case "5":
                case "6":
                case "7":
                case "8":
                case "9":
                case "10":
                    this.Text = "<<Relay Name>> (" + ioBinding + ")\n<<Control Eqn=Value>>\n<<State>>\n<<Status>>";
                    break;
                case "C1":
                case "C2":
                case "C3":
                case "C4":
                case "C5":
                case "C6":
                case "C7":
                case "C8":
                    this.Text = "(" + ioBinding + ")\n<<Value>>\n<<Mode>>";
                    break;
            }
        }
        /// <summary>
        /// Relies on the menu text equalling the binding string. It writes the field directly, then
        /// refreshes the text just as the IOBinding setter does.
        /// </summary>
        private void Bind_Click(Object sender, EventArgs e)
        {
            MenuItem item = (MenuItem)sender;
            this.ioBinding = item.Text;
            SetText();
        }

        // The view selects the label under a right-click, so these act on it.
        private void Cut_Click(Object sender, EventArgs e)
        {
            // cMenu is assigned in OnContextClick, which created the clicked item, so it is set by
            // the time any of these four handlers runs.
            cMenu.View.EditCut();
        }

        private void Copy_Click(Object sender, EventArgs e)
        {
            cMenu.View.EditCopy();
        }

        private void Paste_Click(Object sender, EventArgs e)
        {
            cMenu.View.EditPaste();
        }

        private void Delete_Click(Object sender, EventArgs e)
        {
            cMenu.View.EditDelete();
        }
        
    }
}
