/*
 * Shows the glassboard diagram. This GoView creates an AquaDoc as its document, makes new links as
 * AquaLink, and, while the document is not live, offers a right-click menu for adding annotations
 * and I/O data labels. RefreshLiveStatus is the live path. It walks every object in the document
 * and maps each IODataLabel or SeldatixIONode binding string to an entry in the controller's
 * Inputs or Outputs list. It then writes label text, or alarm and state flags on nodes, between a
 * BeginUpdate and an EndUpdate plus Refresh run through Invoke. The Align methods move selected
 * non-link objects to line up with the primary selection, each inside one named transaction.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using Torlelio.Seldatix.Forms;
using Northwoods.Go;
using Northwoods.Go.Layout;
using Torlelio.Seldatix.Controller;
using static Torlelio.Seldatix.Controller.IO;

namespace Torlelio.Seldatix.GoDiagram
{
    public class AquaView : GoView {
        private bool m_disconnectOnDispose = false;
        public AquaView()
            : base() {
            // Copying is enabled here, and links the user draws are created as AquaLink instances.
            this.AllowCopy = true;
            this.NewLinkClass = typeof(AquaLink);
            contextMenu = new System.Windows.Forms.ContextMenu();
            // One ContextMenu instance is kept for the view's lifetime. Its items are cleared and
            // rebuilt in contextMenu_Popup every time it opens.
            contextMenu.Popup += new System.EventHandler(contextMenu_Popup);
            this.ContextMenu = contextMenu;
            fullScreen = false;
        }

        private Torlelio.Seldatix.Controller.Controller controller;
        public AquaView(Torlelio.Seldatix.Controller.Controller controller)
            : this() {
            this.controller = controller;
        }

        public Torlelio.Seldatix.Controller.Controller Controller {
            get { return controller; }
        }

        /// <summary>
        /// The finalizer takes the unmanaged path only: window handles belong to the UI thread,
        /// not the finalizer thread.
        /// </summary>
        ~AquaView() { if (!this.IsDisposed) this.Dispose(false); }

        /// <summary>
        /// Passes both the managed path and the finalizer's unmanaged path straight to GoView.
        /// </summary>
        protected override void Dispose(bool disposing) { base.Dispose(disposing); }

        public override GoDocument CreateDocument() {
            // GoView calls this to create its default document. Returning AquaDoc is what lets the
            // AquaDoc cast in contextMenu_Popup succeed.
            return new AquaDoc(false);
        }

        public bool DisconnectOnDispose {
            get {
                return m_disconnectOnDispose;
            }
            set {
                m_disconnectOnDispose = value;
            }

        }

        /// <summary>
        /// Uses the controller passed in, not the controller field, which this parameter hides. The
        /// binding string picks the list and index: "A"–"N" and "O"–"Z" map to Inputs[0..25],
        /// "1"–"10" map to Outputs[0..9] as relays, and "C1"–"C8" map to Outputs[10..17] as current
        /// loops. Labels get multi-line text. Nodes get only Alarmed and IOState.
        /// </summary>
        public void RefreshLiveStatus(Torlelio.Seldatix.Controller.Controller controller) {
            // The delegate is created before the try block so that the finally block can always
            // pass it to Invoke.
            SafelyEndUpdateAndRefresh safelyUpdateRefresh = new SafelyEndUpdateAndRefresh(this.EndUpdateAndRefresh);
            // These variables are declared once, outside the loop, and reused for every label in
            // the walk.
            string labelText = "";
            int res = 0;
            string format = "";
            MultiflexInput input = null;
            MultiflexSensorInput sensorI = null;
            MultiflexMeterInput meterI = null;
            MultiflexContactInput contactI = null;
            try {
                // Suspends repainting while many labels change. The matching EndUpdate runs in the
                // finally block.
                this.BeginUpdate();
                // get each iolabel on the glassboard, set the control value based on the associated display setting of the controller
                foreach (GoObject obj in this.Document) {
                    if (obj is IODataLabel) {
                        IODataLabel label = (IODataLabel)obj;
                        // The binding is turned into a string so that the cases below can match it
                        // by name.
                        string ioBinding = label.IOBinding.ToString();
                        switch (ioBinding) {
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
                                // The letter's character code minus 65 gives the index: "A" (65) →
                                // 0, "C" (67) → 2, "N" → 13.
                                input = (MultiflexInput)controller.Inputs[(int)ioBinding[0] - 65];
                                if (input.Enabled) {
                                    // A SensorType name without "420" takes this branch. Both
                                    // branches format the value with "N" plus Resolution. For
                                    // example, Resolution 2 gives "N2", so 12.345 prints as
                                    // "12.35", with group separators for larger numbers.
                                    if (input.SensorType.ToString().IndexOf("420") == -1) {
                                        sensorI = (MultiflexSensorInput)controller.Inputs[(int)ioBinding[0] - 65];
                                        if (sensorI.Enabled) {
                                            res = sensorI.Resolution;
                                            format = "N" + res.ToString();
                                            labelText = sensorI.Name;
                                            labelText = labelText + " (" + sensorI.Location.ToString() + ")";
                                            labelText = labelText + "\n" + sensorI.DisplayedValue.ToString(format);
                                            labelText = labelText + " " + sensorI.UnitsOfMeasure;
                                        } else labelText = " (" + sensorI.Location.ToString() + ")\n" + "<<NOT ENABLED>>";
                                    } else { // 420 sensor is selected input
                                        if (input.Enabled) {
                                            sensorI = (MultiflexSensorInput)controller.Inputs[(int)ioBinding[0] - 65];
                                            res = sensorI.Resolution;
                                            format = "N" + res.ToString();
                                            labelText = sensorI.Name;
                                            labelText = labelText + " (" + sensorI.Location.ToString() + ")";
                                            labelText = labelText + "\n" + sensorI.DisplayedValue.ToString(format);
                                            labelText = labelText + " " + sensorI.UnitsOfMeasure;
                                        }
                                    }
                                } else {
                                    // A disabled input shows only its location and a DISABLED
                                    // marker, not its name.
                                    labelText = "(" + input.Location.ToString() + ")";
                                    labelText = labelText + "\n" + "<<DISABLED>>";
                                }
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
                                // These letters give indices 14 to 25. Their input can be a meter,
                                // a contact, or a 420 sensor, and each is formatted differently.
                                input = (MultiflexInput)controller.Inputs[(int)ioBinding[0] - 65];
                                if (input.Enabled) {
                                    if (input.SensorType.ToString().IndexOf("420") == -1) {
                                        if (controller.Inputs[(int)ioBinding[0] - 65] is MultiflexMeterInput) {
                                            meterI = (MultiflexMeterInput)controller.Inputs[(int)ioBinding[0] - 65];
                                            res = meterI.Resolution;
                                            format = "N" + res.ToString();
                                            labelText = meterI.Name;
                                            labelText = labelText + " (" + meterI.Location.ToString() + ")";
                                            // A meter shows today's volume, not a live reading.
                                            labelText = labelText + "\n" + meterI.VolumeToday.ToString(format);
                                            labelText = labelText + " " + meterI.UnitsOfMeasure;
                                        } else if (controller.Inputs[(int)ioBinding[0] - 65] is MultiflexContactInput) {
                                            contactI = (MultiflexContactInput)controller.Inputs[(int)ioBinding[0] - 65];
                                            labelText = contactI.Name;
                                            labelText = labelText + " (" + contactI.Location.ToString() + ")";
                                            // Contact on-time is shown in minutes with one
                                            // decimal, so 90 seconds prints "1.5min". The current
                                            // state goes on its own line.
                                            labelText = labelText + "\r\n" + (contactI.ActuationOnTime.TotalMinutes).ToString("N1") + "min";
                                            labelText = labelText + "\r\n" + contactI.CurrentState;
                                        }
                                    } else {
                                        // A 420-type input in this range is read as a sensor and
                                        // shows its DisplayedValue like inputs A–N.
                                        sensorI = (MultiflexSensorInput)controller.Inputs[(int)ioBinding[0] - 65];
                                        res = sensorI.Resolution;
                                        format = "N" + res.ToString();
                                        labelText = sensorI.Name;
                                        labelText = labelText + " (" + sensorI.Location.ToString() + ")";
                                        labelText = labelText + "\n" + sensorI.DisplayedValue.ToString(format);
                                        labelText = labelText + " " + sensorI.UnitsOfMeasure;
                                    }
                                } else {
                                    labelText = " (" + input.Location.ToString() + ")";
                                    labelText = labelText + "\n" + "<<DISABLED>>";
                                }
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
                                // The first character's code minus 49 (the code of '1') gives "1"
                                // → 0 and "9" → 8. "10" also starts with '1', so it is set to 9
                                // explicitly.
                                int index = (int)ioBinding[0] - 49;
                                if (ioBinding == "10") {
                                    index = 9;
                                }
                                MultiflexRelayOutput output = (MultiflexRelayOutput)controller.Outputs[index];
                                res = 2;
                                format = "N" + res.ToString();
                                if (output.Enabled) {
                                    labelText = output.Name;
                                    // The location is shown one-based: Location 0 prints "(1)".
                                    labelText = labelText + " (" + ((int)(output.Location) + 1).ToString() + ")";
                                    // The first character of ControlEquation names the controlling
                                    // input by letter. For example, an equation starting with "B"
                                    // reads Inputs[1]. The equation is then printed followed by
                                    // "=" and the control value.
                                    if (output.ControlEquation.Length > 0) {
                                        char charNum = output.ControlEquation[0];
                                        input = (MultiflexInput)controller.Inputs[(int)charNum - 65];
                                        labelText = labelText + "\n" + output.ControlEquation + "=";
                                        if (input is MultiflexSensorInput) {
                                            sensorI = (MultiflexSensorInput)controller.Inputs[(int)charNum - 65];
                                            // The control value uses the decimal places of the
                                            // controlling input's Resolution.
                                            labelText = labelText + output.ControlValue.ToString("N" + sensorI.Resolution.ToString());
                                        } else if (input is MultiflexMeterInput) {
                                            meterI = (MultiflexMeterInput)controller.Inputs[(int)charNum - 65];
                                            labelText = labelText + output.ControlValue.ToString("N" + meterI.Resolution.ToString());
                                        } else if (input is MultiflexContactInput) {
                                            contactI = (MultiflexContactInput)controller.Inputs[(int)charNum - 65];
                                            double controlValue;
                                            // For a contact, the on-time in minutes is formatted,
                                            // parsed back, and divided by 60. For example, 90
                                            // minutes becomes 1.5 and prints "1.5".
                                            if (double.TryParse(contactI.ActuationOnTime.TotalMinutes.ToString(), out controlValue)) {
                                                controlValue = controlValue / 60;
                                                labelText += controlValue.ToString("0.0");
                                            }
                                        }
                                        // The units follow the number directly, with no space
                                        // between them.
                                        labelText += input.UnitsOfMeasure;
                                    }
                                    // Only one status line is added. Blocked wins over
                                    // Interlocked, and any other state is printed only if it is
                                    // neither ON nor OFF, because ON/OFF is covered by the timing
                                    // line below.
                                    if (output.IsBlocked) {
                                        labelText += "\nBlocked";
                                    } else if (output.IsInterlocked) {
                                        labelText += "\nInterlocked";
                                    } else if ((output.CurrentState.ToUpper() != "ON") && (output.CurrentState.ToUpper() != "OFF")) {
                                        labelText = labelText + "\n" + output.CurrentState;
                                    }

                                    // An output that is on shows the minutes of its current
                                    // actuation. An output that is off shows its total minutes
                                    // today.
                                    if (output.On) {
                                        labelText = labelText + "\nON: " + output.TimeOnThisActuation.TotalMinutes.ToString("0.0") + " min";
                                    } else {
                                        labelText = labelText + "\nTotal Today: " + output.TimeOnToday.TotalMinutes.ToString("0.0") + " min";
                                    }
                                } else {
                                    labelText = " (" + output.Location.ToString() + ")";
                                    labelText = labelText + "\n" + "<<DISABLED>>";
                                }
                                break;
                            case "C1":
                            case "C2":
                            case "C3":
                            case "C4":
                            case "C5":
                            case "C6":
                            case "C7":
                            case "C8":
                                // The digit after 'C' picks the output: "C1" → 49 - 49 + 10 =
                                // Outputs[10], "C8" → Outputs[17].
                                MultiflexCurrentLoopOutput currentLoop = (MultiflexCurrentLoopOutput)controller.Outputs[(int)ioBinding[1] - 49 + 10];
                                if (currentLoop.Enabled) {
                                    labelText = currentLoop.Name;
                                    // The location is shown relative to the loop outputs: a
                                    // Location value of 10 prints "(C1)".
                                    labelText = labelText + " (C" + ((int)(currentLoop.Location) - 9).ToString() + ")";
                                    if (currentLoop.AutoControl) {
                                        // In auto mode ControlValue is printed as milliamps as it
                                        // stands.
                                        labelText = labelText + "\n" + currentLoop.ControlValue.ToString() + " mA\nAuto";
                                    } else
                                        labelText = labelText + "\n" + ((currentLoop.ControlValue * 16 / 100) + 4).ToString() + " mA\nManual";
                                } else {
                                    labelText = " (C" + ((int)(currentLoop.Location) - 9).ToString() + ")";
                                    labelText = labelText + "\n" + "<<DISABLED>>";
                                }
                                break;
                            default:
                                // Any other binding, including an empty one, marks the label as
                                // unbound.
                                labelText = "<<NOT BOUND>>";
                                break;
                        }
                        // This runs after every case, so each IODataLabel gets its text replaced
                        // on every refresh.
                        label.Text = labelText;
                    } else if (obj is SeldatixIONode) {
                        // Nodes get no text. Only their alarm flag and the IOState that drives
                        // their appearance are set.
                        SeldatixIONode ioNode = (SeldatixIONode)obj;
                        string ioBinding = ioNode.IOBinding;
                        switch (ioBinding) {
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
                                input = (MultiflexInput)controller.Inputs[(int)ioBinding[0] - 65];
                                if (input.Enabled) {
                                    // Any enabled input in A–N is cast to a sensor, takes its
                                    // alarm flag, and is always marked Active.
                                    sensorI = (MultiflexSensorInput)controller.Inputs[(int)ioBinding[0] - 65];
                                    ioNode.Alarmed = sensorI.Alarmed;
                                    ioNode.IOState = IOState.Active;
                                } else ioNode.IOState = IOState.Disabled;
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
                                input = (MultiflexInput)controller.Inputs[(int)ioBinding[0] - 65];
                                if (input.Enabled) {
                                    // A contact node is Active or Inactive according to whether
                                    // the contact is on.
                                    if (input is MultiflexContactInput) {
                                        contactI = (MultiflexContactInput)controller.Inputs[(int)ioBinding[0] - 65];
                                        ioNode.Alarmed = contactI.Alarmed;
                                        if (contactI.On)
                                            ioNode.IOState = IOState.Active;
                                        else ioNode.IOState = IOState.Inactive;
                                    } else {
                                        // A meter or a 420 sensor: either shows its own alarm.
                                        ioNode.Alarmed = input.Alarmed;
                                        ioNode.IOState = IOState.Active;
                                    }
                                } else ioNode.IOState = IOState.Disabled;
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
                                // The index is computed the same way as for labels, with "10" set
                                // to 9.
                                int index = (int)ioBinding[0] - 49;
                                if (ioBinding == "10") {
                                    index = 9;
                                }
                                MultiflexRelayOutput output = (MultiflexRelayOutput)controller.Outputs[index];
                                if (output.Enabled) {
                                    ioNode.Alarmed = output.Alarmed;
                                    // An enabled relay follows its On flag, and a disabled relay
                                    // is marked Disabled whatever its alarm.
                                    if (output.On)
                                        ioNode.IOState = IOState.Active;
                                    else ioNode.IOState = IOState.Inactive;
                                } else ioNode.IOState = IOState.Disabled;
                                break;
                            case "C1":
                            case "C2":
                            case "C3":
                            case "C4":
                            case "C5":
                            case "C6":
                            case "C7":
                            case "C8":
                                // The digit is parsed and 9 is added: "C1" → 10, "C8" → 17, the
                                // same outputs the label branch uses.
                                int node = Convert.ToInt16(ioBinding[1].ToString()) + 9;
                                if (controller.Outputs[node] is MultiflexCurrentLoopOutput) {
                                    MultiflexCurrentLoopOutput current = (MultiflexCurrentLoopOutput)controller.Outputs[node];
                                    if (current.Enabled) {
                                        ioNode.Alarmed = current.Alarmed;
                                        ioNode.IOState = IOState.Active;
                                    } else ioNode.IOState = IOState.Disabled;
                                } else continue;
                                break;
                            default:
                                // An unrecognised binding leaves the node exactly as it was.
                                continue;
                        }
                    }
                }
            } catch (Exception err) {
                // The first exception ends the walk. Objects not yet reached keep their previous
                // text or state, and the message asks the user to reconnect the LiveView.
                MessageBox.Show("An error occurred attempting to refresh the live status of the controller.\r\n" +
                                "Please disconnect the LiveView, then reconnect." +
                                "\r\n\r\nMessage:" + err.Message );
            } finally {
                // always perform this code no matter what else occurs.
                if (this.IsHandleCreated)
                {
                    // Invoke runs EndUpdate and Refresh on the thread that owns the view's handle,
                    // so this method can be called from another thread. The IsHandleCreated check
                    // is needed because Control.Invoke requires a window handle.
                    this.Invoke(safelyUpdateRefresh);
                }
            }
        }

        /// <summary>
        /// The signature matches EndUpdateAndRefresh, so it can be passed to Control.Invoke.
        /// </summary>
        public delegate void SafelyEndUpdateAndRefresh();

        /// <summary>
        /// Ends the BeginUpdate from RefreshLiveStatus and repaints immediately.
        /// </summary>
        void EndUpdateAndRefresh() {
            this.EndUpdate();
            this.Refresh();
        }
        #region Context Menu and related functions
        /// <summary>
        /// This field is excluded from serialization. Its contents are rebuilt on every popup
        /// anyway.
        /// </summary>
        [NonSerialized]
        private System.Windows.Forms.ContextMenu contextMenu;

        private bool fullScreen;
        private System.Windows.Forms.Form parentForm; //hackery to get th fullscreen functionality working
        /// <summary>
        /// The property can only be set. Fullscreen_Click casts the stored form to LiveViewForm, so
        /// the form must be one before that handler runs.
        /// </summary>
        public System.Windows.Forms.Form ParentForm {
            set { parentForm = value; }
        }

        /// <summary>
        /// Passes straight to GoView. Copying works only because AllowCopy is set in the
        /// constructor.
        /// </summary>
        public override void EditCopy()
        {
            base.EditCopy();
        }

        private void InitializeComponent() {
        }

        /// <summary>
        /// Rebuilds the menu on each opening. A live document leaves it empty, so nothing can be
        /// added while the document is being monitored.
        /// </summary>
        private void contextMenu_Popup(object sender, System.EventArgs e) {
            contextMenu.MenuItems.Clear();
            if (((AquaDoc)this.Document).IsLive) return;

            // The new item goes where the background was right-clicked.
            Point clicked = this.PointToClient(Control.MousePosition);
            // The screen mouse position is turned into client coordinates, then AutoScrollPosition
            // is subtracted. For example, a click at client (100, 50) with AutoScrollPosition
            // (-200, 0) gives (300, 50).
            addPoint = new PointF(clicked.X - this.AutoScrollPosition.X, clicked.Y - this.AutoScrollPosition.Y);
            MenuItem addItem = new MenuItem("Add");
            contextMenu.MenuItems.Add(addItem);
            MenuItem subItem = new MenuItem("Annotation");
            subItem.Click += new System.EventHandler(AddAnnotation_Click);
            addItem.MenuItems.Add(subItem);
            subItem = new MenuItem("I/O Data Label");
            subItem.Click += new System.EventHandler(AddIODataLabel_Click);
            addItem.MenuItems.Add(subItem);
        }

        /// <summary>
        /// Set in contextMenu_Popup and read by both Add handlers, so an item is placed at the last
        /// point where the menu was opened.
        /// </summary>
        private PointF addPoint;

        private void AddAnnotation_Click(object sender, System.EventArgs e) {
            // The WhiteSmoke background is a SolidBrush on a GoRectangle.
            // Annotation.Background_Click depends on exactly that pair of types.
            Annotation annotation = new Annotation("Annotation");
            annotation.Shadowed = false;
            ((GoRectangle)annotation.Background).Brush = Brushes.WhiteSmoke;
            ((GoRectangle)annotation.Background).Pen = Pens.Black;
            annotation.Position = addPoint;
            this.Document.Add(annotation);
        }

        private void AddIODataLabel_Click(object sender, System.EventArgs e) {
            // Starts with placeholder text. Neither the user nor resizing can change it, and
            // RefreshLiveStatus replaces the text once the label is bound and the view is live.
            IODataLabel label = new IODataLabel();
            label.Text = "I/O\nData\nLabel";
            label.Shadowed = false;
            label.Resizable = false;
            label.Editable = false;
            label.Label.Editable = false;
            ((GoRectangle)label.Background).Pen = Pens.Black;
            label.Position = addPoint;
            this.Document.Add(label);
        }

        /// <summary>
        /// The primary selection's SelectionObject is the reference. Every selected object except
        /// links is moved to that left edge inside one transaction, which gives a single named undo
        /// step. A missing or link primary only shows a message.
        /// </summary>
        public virtual void AlignLeftSides() {
            GoObject primary = this.Selection.Primary;
            if (primary != null && !(primary is IGoLink)) {
                StartTransaction();
                float left = primary.SelectionObject.Left;
                foreach (GoObject obj in this.Selection) {
                    GoObject selected = obj.SelectionObject;
                    if (!(selected is IGoLink)) selected.Left = left;
                }
                FinishTransaction("Align Left Sides");
                return;
            }
            MessageBox.Show("Alignment failure: Primary Selection is empty or a link instead of a node.");
        }

        /// <summary>
        /// Moves each non-link selection horizontally onto the primary's center X and keeps each
        /// object's own Y.
        /// </summary>
        public virtual void AlignHorizontalCenters() {
            GoObject primary = this.Selection.Primary;
            if (primary != null && !(primary is IGoLink)) {
                StartTransaction();
                float centerX = primary.SelectionObject.Center.X;
                foreach (GoObject obj in this.Selection) {
                    GoObject selected = obj.SelectionObject;
                    if (!(selected is IGoLink)) selected.Center = new PointF(centerX, selected.Center.Y);
                }
                FinishTransaction("Align Horizontal Centers");
                return;
            }
            MessageBox.Show("Alignment failure: Primary Selection is empty or a link instead of a node.");
        }

        /// <summary>
        /// Works like AlignLeftSides, using the primary's right edge.
        /// </summary>
        public virtual void AlignRightSides() {
            GoObject primary = this.Selection.Primary;
            if (primary != null && !(primary is IGoLink)) {
                StartTransaction();
                float right = primary.SelectionObject.Right;
                foreach (GoObject obj in this.Selection) {
                    GoObject selected = obj.SelectionObject;
                    if (!(selected is IGoLink)) selected.Right = right;
                }
                FinishTransaction("Align Right Sides");
                return;
            }
            MessageBox.Show("Alignment failure: Primary Selection is empty or a link instead of a node.");
        }

        /// <summary>
        /// Works like AlignLeftSides, using the primary's top edge.
        /// </summary>
        public virtual void AlignTops() {
            GoObject primary = this.Selection.Primary;
            if (primary != null && !(primary is IGoLink)) {
                StartTransaction();
                float top = primary.SelectionObject.Top;
                foreach (GoObject obj in this.Selection) {
                    GoObject selected = obj.SelectionObject;
                    if (!(selected is IGoLink)) selected.Top = top;
                }
                FinishTransaction("Align Tops");
                return;
            }
            MessageBox.Show("Alignment failure: Primary Selection is empty or a link instead of a node.");
        }

        /// <summary>
        /// Moves each non-link selection vertically onto the primary's center Y and keeps each
        /// object's own X.
        /// </summary>
        public virtual void AlignVerticalCenters() {
            GoObject primary = this.Selection.Primary;
            if (primary != null && !(primary is IGoLink)) {
                StartTransaction();
                float centerY = primary.SelectionObject.Center.Y;
                foreach (GoObject obj in this.Selection) {
                    GoObject selected = obj.SelectionObject;
                    if (!(selected is IGoLink)) selected.Center = new PointF(selected.Center.X, centerY);
                }
                FinishTransaction("Align Vertical Centers");
                return;
            }
            MessageBox.Show("Alignment failure: Primary Selection is empty or a link instead of a node.");
        }

        /// <summary>
        /// Works like AlignLeftSides, using the primary's bottom edge.
        /// </summary>
        public virtual void AlignBottoms() {
            GoObject primary = this.Selection.Primary;
            if (primary != null && !(primary is IGoLink)) {
                StartTransaction();
                float bottom = primary.SelectionObject.Bottom;
                foreach (GoObject obj in this.Selection) {
                    GoObject selected = obj.SelectionObject;
                    if (!(selected is IGoLink)) selected.Bottom = bottom;
                }
                FinishTransaction("Align Bottoms");
                return;
            }
            MessageBox.Show("Alignment failure: Primary Selection is empty or a link instead of a node.");
        }

        /// <summary>
        /// Flips the stored flag and pushes it to the parent LiveViewForm, so the flag and the
        /// form's FullScreen stay in step.
        /// </summary>
        private void Fullscreen_Click(object sender, System.EventArgs e) 
        {
            LiveViewForm view = (LiveViewForm) parentForm;
            fullScreen = !fullScreen;
            view.FullScreen = fullScreen;
        }
        #endregion
    }
}
