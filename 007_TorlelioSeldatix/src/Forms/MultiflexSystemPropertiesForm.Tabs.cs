/*
 * Shows and edits one controller's system properties across tabbed pages. On load it refreshes the
 * controller's system properties behind a two-step progress window, then fills every tab from the
 * controller and clears the dirty flag. Handlers such as OnDialOutTypeGroupBoxChange and
 * clock_MouseDown call EnableApplyButton, which sets isDirty. OK and Apply run CommitChanges,
 * which checks the password pair and, only when dirty, writes the general, alarm, dial-out and
 * modem values back before a single UpdateSystemProperties call. Alarm clear buttons ask for
 * confirmation, call the controller, and on success rebuild the affected tab from fresh controller
 * data.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Data;

namespace Torlelio.Seldatix.Forms
{
	/// <summary>
	/// Summary description for MultiflexSystemPropertiesForm.
	/// </summary>
	public partial class MultiflexSystemPropertiesForm : System.Windows.Forms.Form
	{
		/// <summary>
		/// Closes without committing, so edits still on the form are dropped; anything an earlier
		/// Apply already sent stays on the controller.
		/// </summary>
		private void buttonCancel_Click(object sender, System.EventArgs e)
		{
			Close();
		}

		private void MultiflexSystemPropertiesForm_Load(object sender, System.EventArgs e)
		{
			// The progress window has a range of 0 to 2 and is stepped once before and once after
			// the refresh, so it shows half-way while the controller is being read.
			frmProgress progress = new frmProgress();
			progress.Minimum = 0;
			progress.Maximum = 2;
			progress.Title = "Download System Properties";
			progress.Status = "Getting latest System Properties information from controller...";
			progress.Show();
			progress.Increment();
			// The refresh must run before InitializeAllTabs so every tab reads the values just
			// fetched rather than whatever the controller object held before.
			controller.RefreshSystemProperties();
			progress.Increment();
			progress.Close();

			InitializeAllTabs();
			// Set after the refresh so the title shows the controller's current name.
			this.Text = "System Properties: " + controller.Name;
		}
		/// <summary>
		/// Runs every tab initializer in turn and then marks the form clean, so callers get a
		/// freshly loaded, unmodified form.
		/// </summary>
		private void InitializeAllTabs()
		{
            InitializeGeneralTab();
            InitializeDiagnosticTab();
            InitializeActiveAlarmsTab();
            InitializeSystemAlarmTab();
            InitializeAlarmDialOutTab();
            InitializeCommunicationsTab();
            InitializeActivityLogTab();
            InitializeSaveAndRestoreTab();

			// Resetting after all tabs are filled clears any dirty state set while filling them,
			// so the form opens with Apply disabled.
			buttonApply.Enabled = false;
			isDirty = false;
		}
		/// <summary>
		/// Copies identity, password and login options into the General tab and locks fields by
		/// user: the built-in IDs "admin" and "public" cannot be renamed, and any user other than
		/// "admin" loses the names group and the two option checkboxes.
		/// </summary>
		private void InitializeGeneralTab()
		{
            textBoxSiteName.Text = controller.SiteName;
            textBoxControllerName.Text = controller.Name;
            textBoxSerialNumber.Text = controller.SerialNumber;
            textBoxFirmwareVersion.Text = controller.FirmwareVersion;
			checkBoxLCDPasswords.Checked = controller.AllowLCDLogin;
			checkBoxUseMetricUnits.Checked = controller.UseMetricUnits;
			textBoxUserID.Text = controller.UserID;
			textBoxPassword.Text = controller.Password;
			// The confirm box gets the same password so the match checks in
			// textBoxPasswordConfirm_Validating and CommitChanges pass until the user edits one of
			// them.
			textBoxPasswordConfirm.Text = controller.Password;
			checkBoxLockoutLogin.Checked = controller.LockoutLogin;

			// Default User ID's cannot be changed by users
			if (controller.UserID == "admin" || 
                controller.UserID == "public")
				textBoxUserID.Enabled = false;

			// Only the administrator can change the passwords
			if (controller.UserID != "admin")
			{
				groupBoxNames.Enabled = false;
				checkBoxLCDPasswords.Enabled = false;
				checkBoxUseMetricUnits.Enabled = false;
			}
		}
		/// <summary>
		/// Fills the modem and network fields only for "admin"; other users keep whatever values
		/// the designer gave these controls.
		/// </summary>
		private void InitializeCommunicationsTab()
		{
			if (controller.UserID == "admin")
			{
				// Assigning a NumericUpDown.Value outside its Minimum and Maximum throws, and
				// nothing in this method catches it, so an out-of-range ring count or port would
				// leave the load handler with an exception.
				numericUpDownModemRingcount.Value = controller.ModemRingCount;
				textBoxModemInitString.Text = controller.ModemInitString;

				textBoxIPAddress.Text = controller.TelnetHost;
				textBoxNetmask.Text = controller.SubnetMask;
				textBoxGateway.Text = controller.Gateway;
				numericUpDownHttpPort.Value = controller.HttpPort;
				numericUpDownTelnetPort.Value = controller.TelnetPort;
				// Upper-casing only changes letter case for display.
				textBoxMacAddress.Text = controller.MacAddress.ToUpper();
				checkBoxEthernetEnabled.Checked = controller.EthernetEnabled;

				textBoxIPAddress.Text = controller.TelnetHost;
				numericUpDownTelnetPort.Value = controller.TelnetPort;
			}
		}
		/// <summary>
		/// Fetches the current alarms from the controller and binds them to the grid through a new
		/// DataTable, so each call replaces the rows shown instead of adding to them.
		/// </summary>
		private void InitializeActiveAlarmsTab()
		{
			// Get the alarms
            controller.GetCurrentAlarms();
			DataTable dataTableAlarms = new DataTable();
			DataColumn columnName = new DataColumn("Name", typeof( System.String ));
			DataColumn columnTime = new DataColumn("Date", typeof( System.DateTime ));
			DataColumn columnActivity = new DataColumn("Activity", typeof( System.String ));

			dataTableAlarms.Columns.Add(columnName);
			dataTableAlarms.Columns.Add(columnTime);
			dataTableAlarms.Columns.Add(columnActivity);

			DataRow row;
            // One row per alarm with name, timestamp and activity; the Date column is typed
            // DateTime, so Timestamp must convert to it or Rows.Add fails.
            foreach (Alarm alarm in controller.Alarms)
			{
				row = dataTableAlarms.NewRow();
				row["Name"] = alarm.IOName;
				row["Date"] = alarm.Timestamp;
				row["Activity"] = alarm.Activity;
				dataTableAlarms.Rows.Add(row);
			}

			// Clearing is only offered when at least one alarm is listed; with zero rows the
			// button is disabled.
			if (dataTableAlarms.Rows.Count > 0)
				buttonClearAlarms.Enabled = true;
			else
				buttonClearAlarms.Enabled = false;

			dataGridActiveAlarms.DataSource = dataTableAlarms;
		}

		/// <summary>
		/// Builds the activity log grid from controller.ActivityLog, translating each entry's user
		/// index into a user name.
		/// </summary>
		private void InitializeActivityLogTab()
		{
			DataTable dataTableActivity = new DataTable();
			DataColumn columnUser = new DataColumn("User", typeof( System.String ));
			DataColumn columnIOName = new DataColumn("I/O Name", typeof( System.String ));
			DataColumn columnDate = new DataColumn("Date", typeof( System.DateTime ));
			DataColumn columnActivity = new DataColumn("Activity", typeof( System.String ));

			dataTableActivity.Columns.Add(columnUser);
			dataTableActivity.Columns.Add(columnIOName);
			dataTableActivity.Columns.Add(columnDate);
			dataTableActivity.Columns.Add(columnActivity);

            DataRow row;
			foreach (Torlelio.Seldatix.Controller.MultiflexSeriesController.MultiflexActivityLog item in controller.ActivityLog)
			{
				row = dataTableActivity.NewRow();
                // The ID is trimmed before matching, so " 3 " maps to UserIndex3Name; only single
                // digits 0 through 8 have names.
                switch (item.UserID.Trim())
				{
					case "0":
						row["User"] = controller.UserIndex0Name;
						break;
					case "1":
						row["User"] = controller.UserIndex1Name;
						break;
					case "2":
						row["User"] = controller.UserIndex2Name;
						break;
					case "3":
						row["User"] = controller.UserIndex3Name;
						break;
					case "4":
						row["User"] = controller.UserIndex4Name;
						break;
					case "5":
						row["User"] = controller.UserIndex5Name;
						break;
					case "6":
						row["User"] = controller.UserIndex6Name;
						break;
					case "7":
						row["User"] = controller.UserIndex7Name;
						break;
					case "8":
						row["User"] = controller.UserIndex8Name;
						break;
					// Any other value, such as "9", "10" or an empty string, is shown as
					// "Unknown".
					default:
						row["User"] = "Unknown";
						break;
				}
				row["I/O Name"] = item.IOName;
				row["Date"] = item.ActivityDate;
				row["Activity"] = item.Activity;
				dataTableActivity.Rows.Add(row);
			}

			dataGridActivityLog.DataSource = dataTableActivity;
		}
		/// <summary>
		/// Lists saved configuration files when the folder exists and, for users other than
		/// "admin", disables the save and restore page's controls.
		/// </summary>
		private void InitializeSaveAndRestoreTab()
		{
			listViewSavedConfigFiles.Items.Clear();
			// When the folder is missing the list stays empty after the Clear above, with no
			// error.
			if (System.IO.Directory.Exists(saveAndRestoreDirectoryPath))
				GetConfigurationFiles(saveAndRestoreDirectoryPath);

			// set disabled controls if the user is not the admin
			if (controller.UserID != "admin")
			{
				foreach (TabPage tabPage in this.tabControlSystemPropertyPages.TabPages)
				{
					// The page is found by its Name string, so renaming tabPageSaveRestore in the
					// designer would leave its controls enabled for every user.
					if (tabPage.Name == "tabPageSaveRestore")
					{
						// Only the page's direct children are touched; controls nested inside them
						// follow their parent's disabled state in WinForms.
						foreach (Control c in tabPage.Controls)
							c.Enabled = false;
					}
				}
			}
		}
		/// <summary>
		/// Loads the dial-out and alarm-relay choices for the six system alarms plus the
		/// open-contacts option, then refreshes the alarm icons and clear buttons.
		/// </summary>
		private void InitializeSystemAlarmTab()
		{
			checkBox12VRelaySupplyDialOutOnAlarm.Checked = controller.AdminAlarm12VRelaySupply.DialOutWhenAlarmed;
            checkBox12VRelaySupplySetAlarmRelay.Checked = controller.AdminAlarm12VRelaySupply.TurnOnAlarmRelayWhenAlarmed;
			checkBox15VExternalSupplyDialOutOnAlarm.Checked = controller.AdminAlarm15VExternalSupply.DialOutWhenAlarmed;
            checkBox15VExternalSupplySetAlarmRelay.Checked = controller.AdminAlarm15VExternalSupply.TurnOnAlarmRelayWhenAlarmed;
			checkBoxInternal25VDialOutOnAlarm.Checked = controller.AdminAlarm25VInternal.DialOutWhenAlarmed;
            checkBoxInternal25VSetAlarmRelay.Checked = controller.AdminAlarm25VInternal.TurnOnAlarmRelayWhenAlarmed;
			checkBoxPowerOnFaultDialOutOnAlarm.Checked = controller.AdminAlarmPowerOnFault.DialOutWhenAlarmed;
            checkBoxPowerOnFaultSetAlarmRelay.Checked = controller.AdminAlarmPowerOnFault.TurnOnAlarmRelayWhenAlarmed;
            checkBoxRelay15FuseDialOutOnAlarm.Checked = controller.AdminAlarmRelay1Thru5Fuse.DialOutWhenAlarmed;
            checkBoxRelay15FuseSetAlarmRelay.Checked = controller.AdminAlarmRelay1Thru5Fuse.TurnOnAlarmRelayWhenAlarmed;
            checkBoxRelay610FuseDialOutOnAlarm.Checked = controller.AdminAlarmRelay6Thru10Fuse.DialOutWhenAlarmed;
            checkBoxRelay610FuseSetAlarmRelay.Checked = controller.AdminAlarmRelay6Thru10Fuse.TurnOnAlarmRelayWhenAlarmed;
            checkBoxOpenAlarmRelayContactsOnAlarm.Checked = controller.OpenAlarmRelayContactsOnAlarm;
			// Also run after a single alarm is cleared, so the icons reflect the controller's new
			// alarm state.
			SetSystemAlarmsStatus();
		}
		/// <summary>
		/// Fills the four dial-out groups for "admin" and disables them for everyone else.
		/// </summary>
		private void InitializeAlarmDialOutTab()
        {
            if (controller.UserID == "admin")
            {
                // Inside the outer test this check is always true, so it adds no extra condition.
                if (controller.UserID == "admin")
                {
                    try
                    {
                        // Dialout 1
                        comboBoxDialOut1Type.SelectedIndex = controller.DialOut1.DialOutType == Torlelio.Seldatix.Controller.MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes.Phone ? 1 : 0;
                        textBoxDialOut1Number.Text = controller.DialOut1.NumberToDial;

                        numericUpDownPagerDelay1.Value = controller.DialOut1.PagerDelayInSeconds;
                        numericUpDownPagerMessage1.Value = controller.DialOut1.PagerNumericalMessage;
                        groupBoxPagerInfo1.Enabled = controller.DialOut1.DialOutType == Torlelio.Seldatix.Controller.MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes.Pager;

                        // Dialout 2
                        comboBoxDialOut2Type.SelectedIndex = controller.DialOut2.DialOutType == Torlelio.Seldatix.Controller.MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes.Phone ? 1 : 0;
                        textBoxDialOut2Number.Text = controller.DialOut2.NumberToDial;

                        numericUpDownPagerDelay2.Value = controller.DialOut2.PagerDelayInSeconds;
                        numericUpDownPagerMessage2.Value = controller.DialOut2.PagerNumericalMessage;
                        groupBoxPagerInfo2.Enabled = controller.DialOut2.DialOutType == Torlelio.Seldatix.Controller.MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes.Pager;

                        // Dialout 3
                        comboBoxDialOut3Type.SelectedIndex = controller.DialOut3.DialOutType == Torlelio.Seldatix.Controller.MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes.Phone ? 1 : 0;
                        textBoxDialOut3Number.Text = controller.DialOut3.NumberToDial;

                        numericUpDownPagerDelay3.Value = controller.DialOut3.PagerDelayInSeconds;
                        numericUpDownPagerMessage3.Value = controller.DialOut3.PagerNumericalMessage;
                        groupBoxPagerInfo3.Enabled = controller.DialOut3.DialOutType == Torlelio.Seldatix.Controller.MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes.Pager;

                        // Dialout 4
                        comboBoxDialOut4Type.SelectedIndex = controller.DialOut4.DialOutType == Torlelio.Seldatix.Controller.MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes.Phone ? 1 : 0;
                        textBoxDialOut4Number.Text = controller.DialOut4.NumberToDial;

                        numericUpDownPagerDelay4.Value = controller.DialOut4.PagerDelayInSeconds;
                        numericUpDownPagerMessage4.Value = controller.DialOut4.PagerNumericalMessage;
                        groupBoxPagerInfo4.Enabled = controller.DialOut4.DialOutType == Torlelio.Seldatix.Controller.MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes.Pager;
                    }
                    catch
                    {
                        // Any exception from any of the four dial-outs, such as a pager delay
                        // outside its NumericUpDown range, disables all four groups, including
                        // ones that loaded without error.
                        groupBoxDialOut1.Enabled = false;
                        groupBoxDialOut2.Enabled = false;
                        groupBoxDialOut3.Enabled = false;
                        groupBoxDialOut4.Enabled = false;
                    }
                }
            }
            else
            {
                groupBoxDialOut1.Enabled = false;
                groupBoxDialOut2.Enabled = false;
                groupBoxDialOut3.Enabled = false;
                groupBoxDialOut4.Enabled = false;
            }
		}

		/// <summary>
		/// For each of the six system alarms, picks an icon from imageList32x32 and enables its
		/// clear button only while that alarm is raised.
		/// </summary>
		private void SetSystemAlarmsStatus()
		{
			// The two relay fuse alarms use image 1 when alarmed and image 0 otherwise; the image
			// list needs at least two entries for them.
			if (controller.AdminAlarmRelay1Thru5Fuse.IsAlarmed)
			{
				this.pictureBoxAlarmedRelay15Fuse.Image = this.imageList32x32.Images[1];
				this.buttonClearAlarmRelay15Fuse.Enabled = true;
			}
			else
			{
				this.pictureBoxAlarmedRelay15Fuse.Image = this.imageList32x32.Images[0];
				this.buttonClearAlarmRelay15Fuse.Enabled = false;
			}
			
			if (controller.AdminAlarm15VExternalSupply.IsAlarmed)
			{
				// The supply and power-on alarms use image 2 when alarmed and image 3 otherwise,
				// so imageList32x32 must hold at least four images or indexing throws.
				this.pictureBoxAlarmedExternalSupply15V.Image = this.imageList32x32.Images[2];
				this.buttonClearAlarmExternalSupply15V.Enabled = true;
			}
			else
			{
				this.pictureBoxAlarmedExternalSupply15V.Image = this.imageList32x32.Images[3];	
				this.buttonClearAlarmExternalSupply15V.Enabled = false;
			}

			if (controller.AdminAlarm25VInternal.IsAlarmed)
			{
				this.pictureBoxAlarmedInternal25V.Image = this.imageList32x32.Images[2];
				this.buttonClearAlarmInternal25V.Enabled = true;
			}
			else
			{
				this.pictureBoxAlarmedInternal25V.Image = this.imageList32x32.Images[3];
				this.buttonClearAlarmInternal25V.Enabled = false;
			}
			
			if (controller.AdminAlarmPowerOnFault.IsAlarmed)
			{
				this.pictureBoxAlarmedPowerOnFault.Image = this.imageList32x32.Images[2];
				this.buttonClearAlarmPowerOnFault.Enabled = true;
			}
			else
			{
				this.pictureBoxAlarmedPowerOnFault.Image = this.imageList32x32.Images[3];
				this.buttonClearAlarmPowerOnFault.Enabled = false;
			}
			
			if (controller.AdminAlarmRelay6Thru10Fuse.IsAlarmed)
			{
				this.pictureBoxAlarmedRelay610Fuse.Image = this.imageList32x32.Images[1];
				this.buttonClearAlarmRelay610Fuse.Enabled = true;
			}
			else
			{
				this.pictureBoxAlarmedRelay610Fuse.Image = this.imageList32x32.Images[0];
				this.buttonClearAlarmRelay610Fuse.Enabled = false;
			}

			if (controller.AdminAlarm12VRelaySupply.IsAlarmed)
			{
				this.pictureBoxAlarmedRelaySupply12V.Image = this.imageList32x32.Images[2];
				this.buttonClearAlarmRelaySupply12V.Enabled = true;
			}
			else
			{
				this.pictureBoxAlarmedRelaySupply12V.Image = this.imageList32x32.Images[3];
				this.buttonClearAlarmRelaySupply12V.Enabled = false;
			}
		}
		/// <summary>
		/// Shows read-only diagnostic readings as text; booleans become fixed words and numbers use
		/// their default ToString formatting.
		/// </summary>
		private void InitializeDiagnosticTab()
		{
            checkBoxFeedVerify.Checked = controller.FeedVerifyEnabled;
			textBoxACCurrent.Text = controller.ACCurrent.ToString();
			textBoxAlarmRelayContactsStatus.Text = controller.AlarmRelayContactsAreOpen ? "Contacts are OPEN" : "Contacts are CLOSED";
			textBoxInternal25V.Text = controller.Internal2Point5Volt.ToString();
			textBox15VExternalSupply.Text = controller.ExternalSupply15Volt.ToString();
			textBoxRelaySupply12V.Text = controller.RelaySupply12V.ToString();
			textBoxResetToFactory.Text = controller.ResetToFactory.ToString();
			textBoxWatchdogResets.Text = controller.WatchdogResetCount.ToString();
			// False is shown as "FAILED", not "DISABLED".
			textBoxRelaysEnabled.Text = controller.RelayOutputsAndDigitalInputsEnabled ? "ENABLED" : "FAILED";
		}
		/// <summary>
		/// The cast means this handler may only be attached to NumericUpDown controls; any other
		/// sender throws InvalidCastException.
		/// </summary>
		private void numericUpDownKeyUp(object sender, System.Windows.Forms.KeyEventArgs e)
		{
			NumericUpDown tb = (NumericUpDown)sender;
			tb.Value = tb.Value;		// BUG: The clock won't update unless you assign the value to the control
		}
		/// <summary>
		/// Shared change handler: isDirty is what makes CommitChanges write anything, and the Apply
		/// button mirrors it.
		/// </summary>
		private void EnableApplyButton(object sender, System.EventArgs e)
		{
			// Enable the apply button
			isDirty = true;
			buttonApply.Enabled = true;
		}
		/// <summary>
		/// After a Yes, ClearAllAlarms decides the outcome: true reloads the active alarm list from
		/// the controller; false shows an error and leaves the grid as it was.
		/// </summary>
		private void buttonClearAlarms_Click(object sender, System.EventArgs e)
		{
            DialogResult result =
			    MessageBox.Show(
			        this,
			        "Are you sure you want to clear all System and I/O alarms?",
			        "Clear Alarms Confirmation",
			        MessageBoxButtons.YesNo,
			        MessageBoxIcon.Question
				    );

            if (result == DialogResult.Yes)
            {
                if (controller.ClearAllAlarms())
                    InitializeActiveAlarmsTab();
                else
				    MessageBox.Show(
					    this, 
					    "An error occurred clearing the alarms", 
					    "Clear Active Alarms",
					    MessageBoxButtons.OK,
					    MessageBoxIcon.Error
					    );
            }

		}

		/// <summary>
		/// Re-evaluates all four pager groups whichever combo changed, enabling pager details when
		/// index 0 is selected, and then marks the form dirty.
		/// </summary>
		private void OnDialOutTypeGroupBoxChange(object sender, System.EventArgs e)
		{
			// Turn on/off the pager time controller based on the selected index
			groupBoxPagerInfo1.Enabled = comboBoxDialOut1Type.SelectedIndex == 0;
			groupBoxPagerInfo2.Enabled = comboBoxDialOut2Type.SelectedIndex == 0;
			groupBoxPagerInfo3.Enabled = comboBoxDialOut3Type.SelectedIndex == 0;
			groupBoxPagerInfo4.Enabled = comboBoxDialOut4Type.SelectedIndex == 0;

			// Perform the logic for the apply button
			EnableApplyButton(sender, e);
		}

		/// <summary>
		/// The form closes only when CommitChanges returns true, which fails only on a password
		/// mismatch, so a mismatch keeps the form open for correction.
		/// </summary>
		private void buttonOK_Click(object sender, System.EventArgs e)
		{
			if (CommitChanges())
				Close();
		}

		/// <summary>
		/// Commits but keeps the form open; the result is not used, and the mismatch message comes
		/// from CommitChanges itself.
		/// </summary>
		private void buttonApply_Click(object sender, System.EventArgs e)
		{
            CommitChanges();
		}
        /// <summary>
        /// Returns true when the string holds any of '&lt;', '&gt;', '?' or '&amp;'; for
        /// "Site&amp;1" IndexOfAny returns 4, giving true, while "Site 1" returns -1, giving false.
        /// </summary>
        private bool ContainsHTMLChars(string s)
        {
            string chars = "<>?&";
            char[] anyOf = chars.ToCharArray();
            int i = s.IndexOfAny(anyOf);
            if (i < 0)
                return false;
            return true;
        }
		/// <summary>
		/// Writes the edited values to the controller and resets the dirty state; returns false
		/// only when the two password boxes differ, before anything is written.
		/// </summary>
		private bool CommitChanges()
		{
            // Verify passwords
			if (textBoxPassword.Text != textBoxPasswordConfirm.Text)
			{
				MessageBox.Show("Passwords do not match.\r\nPlease re-enter the passwords.", "Password Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
				return false;
			}

            // Handle the controller's system update notification
            // Removed first, so that repeated Applies leave one subscription.
            controller.OnSystemPropertyChange -= new Torlelio.Seldatix.Controller.MultiflexSeriesController.SystemPropertyChangeHandler(controller_OnSystemPropertyChange);
            // The subscription is made before the dirty check, so even a commit with nothing
            // changed connects the clock restart to the controller's change event.
            controller.OnSystemPropertyChange += new Torlelio.Seldatix.Controller.MultiflexSeriesController.SystemPropertyChangeHandler(controller_OnSystemPropertyChange);
            
			// Save the changes
			bool retVal = true;
			// When nothing is dirty, no property is written and the method still returns true and
			// disables Apply.
			if (isDirty)
			{
				// Only General, system alarm, dial-out and modem values are sent; the network,
				// port and Ethernet fields loaded by InitializeCommunicationsTab are not assigned
				// here.
				controller.SiteName = textBoxSiteName.Text;
                controller.Name = textBoxControllerName.Text;
				controller.Password = textBoxPassword.Text;
				controller.UserID = textBoxUserID.Text;
				controller.AllowLCDLogin = checkBoxLCDPasswords.Checked;
				controller.UseMetricUnits = checkBoxUseMetricUnits.Checked;
				controller.LockoutLogin = checkBoxLockoutLogin.Checked;

                // Each system alarm takes its dial-out and alarm-relay flags straight from the
                // matching checkbox pair on the System Alarm tab.
                controller.AdminAlarm12VRelaySupply.DialOutWhenAlarmed = checkBox12VRelaySupplyDialOutOnAlarm.Checked;
                controller.AdminAlarm12VRelaySupply.TurnOnAlarmRelayWhenAlarmed = checkBox12VRelaySupplySetAlarmRelay.Checked;;
                controller.AdminAlarm15VExternalSupply.DialOutWhenAlarmed = checkBox15VExternalSupplyDialOutOnAlarm.Checked;
                controller.AdminAlarm15VExternalSupply.TurnOnAlarmRelayWhenAlarmed = checkBox15VExternalSupplySetAlarmRelay.Checked;;
                controller.AdminAlarm25VInternal.DialOutWhenAlarmed = checkBoxInternal25VDialOutOnAlarm.Checked;
                controller.AdminAlarm25VInternal.TurnOnAlarmRelayWhenAlarmed = checkBoxInternal25VSetAlarmRelay.Checked;;
                controller.AdminAlarmPowerOnFault.DialOutWhenAlarmed = checkBoxPowerOnFaultDialOutOnAlarm.Checked;
                controller.AdminAlarmPowerOnFault.TurnOnAlarmRelayWhenAlarmed = checkBoxPowerOnFaultSetAlarmRelay.Checked;;
                controller.AdminAlarmRelay1Thru5Fuse.DialOutWhenAlarmed = checkBoxRelay15FuseDialOutOnAlarm.Checked;
                controller.AdminAlarmRelay1Thru5Fuse.TurnOnAlarmRelayWhenAlarmed = checkBoxRelay15FuseSetAlarmRelay.Checked;
                controller.AdminAlarmRelay6Thru10Fuse.DialOutWhenAlarmed = checkBoxRelay610FuseDialOutOnAlarm.Checked;
                controller.AdminAlarmRelay6Thru10Fuse.TurnOnAlarmRelayWhenAlarmed = checkBoxRelay610FuseSetAlarmRelay.Checked;;

                controller.OpenAlarmRelayContactsOnAlarm = checkBoxOpenAlarmRelayContactsOnAlarm.Checked;

				// One MultiflexDialOutProperty is created, then filled and assigned for each of
				// the four dial-outs in turn.
				Torlelio.Seldatix.Controller.MultiflexSeriesController.MultiflexDialOutProperty mdp;
				// Dialout 1
				mdp = new Torlelio.Seldatix.Controller.MultiflexSeriesController.MultiflexDialOutProperty();
				// Combo index 0 is stored as enum value 1 and index 1 as value 0. This is the
				// reverse of the order on load, where Phone selects index 1 and every other
				// type selects index 0. For example, SelectedIndex 0 is cast to (DialOutTypes)1.
				// Keep this mapping in step with InitializeAlarmDialOutTab and
				// OnDialOutTypeGroupBoxChange.
				mdp.DialOutType = (Torlelio.Seldatix.Controller.MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes)(comboBoxDialOut1Type.SelectedIndex == 0 ? 1 : 0);
				mdp.NumberToDial = textBoxDialOut1Number.Text;
				mdp.PagerDelayInSeconds = System.Convert.ToInt32(numericUpDownPagerDelay1.Value);
				mdp.PagerNumericalMessage = System.Convert.ToInt32(numericUpDownPagerMessage1.Value);
				// Convert.ToInt32 on the NumericUpDown decimal rounds to the nearest whole number,
				// so a fractional value is not truncated.
				controller.DialOut1 = mdp;

				// Dialout 2
				mdp.DialOutType = (Torlelio.Seldatix.Controller.MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes)(comboBoxDialOut2Type.SelectedIndex == 0 ? 1 : 0);
				mdp.NumberToDial = textBoxDialOut2Number.Text;
				mdp.PagerDelayInSeconds = System.Convert.ToInt32(numericUpDownPagerDelay2.Value);
				mdp.PagerNumericalMessage = System.Convert.ToInt32(numericUpDownPagerMessage2.Value);
				controller.DialOut2 = mdp;

				// Dialout 3
				mdp.DialOutType = (Torlelio.Seldatix.Controller.MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes)(comboBoxDialOut3Type.SelectedIndex == 0 ? 1 : 0);
				mdp.NumberToDial = textBoxDialOut3Number.Text;
				mdp.PagerDelayInSeconds = System.Convert.ToInt32(numericUpDownPagerDelay3.Value);
				mdp.PagerNumericalMessage = System.Convert.ToInt32(numericUpDownPagerMessage3.Value);
				controller.DialOut3 = mdp;

				// Dialout 4
				mdp.DialOutType = (Torlelio.Seldatix.Controller.MultiflexSeriesController.MultiflexDialOutProperty.DialOutTypes)(comboBoxDialOut4Type.SelectedIndex == 0 ? 1 : 0);
				mdp.NumberToDial = textBoxDialOut4Number.Text;
				mdp.PagerDelayInSeconds = System.Convert.ToInt32(numericUpDownPagerDelay4.Value);
				mdp.PagerNumericalMessage = System.Convert.ToInt32(numericUpDownPagerMessage4.Value);
				controller.DialOut4 = mdp;

				// Dialout settings
				controller.ModemRingCount = System.Convert.ToInt32(numericUpDownModemRingcount.Value);
				controller.ModemInitString = textBoxModemInitString.Text;

				// Get and set all the System properties
				controller.UpdateSystemProperties();
			}

			// Reached on every successful path, so after a commit the form is clean until the next
			// edit.
			isDirty = false;
			buttonApply.Enabled = false;
			return retVal;
		}

		/// <summary>
		/// Rejects a name holding any character ContainsHTMLChars finds and keeps focus on the box;
		/// otherwise it clears the error icon.
		/// </summary>
		private void textBoxName_Validating(object sender, System.ComponentModel.CancelEventArgs e)
		{
            // Verify entry
            if (ContainsHTMLChars(((TextBox)sender).Text))
            {
                // The check only refuses '<', '>', '?' and '&', so other punctuation passes
                // despite this message.
                errorProviderSystemProperties.SetError((TextBox)sender, "Invalid name. Only letters, numbers, and spaces are allowed");
                e.Cancel = true;
            }
            else
                errorProviderSystemProperties.SetError((TextBox)sender, "");
		}

		private void textBoxPassword_Validating(object sender, System.ComponentModel.CancelEventArgs e)
		{
            // The anchors and '+' require one or more ASCII letters or digits and nothing else:
            // "abc123" passes, while "abc 1" and an empty box fail.
            string regex = @"^[a-zA-Z0-9]+$";
            System.Text.RegularExpressions.Regex r = new System.Text.RegularExpressions.Regex(regex);
			if (r.IsMatch(this.textBoxPassword.Text))
				errorProviderSystemProperties.SetError((TextBox)sender, "");
			else
			{
				errorProviderSystemProperties.SetError((TextBox)sender, "The password must contain numbers and/or letters only");
				e.Cancel = true;
			}
		}

		/// <summary>
		/// Keeps focus on the confirm box until it equals the password box exactly, including case.
		/// </summary>
		private void textBoxPasswordConfirm_Validating(object sender, System.ComponentModel.CancelEventArgs e)
		{
			// Verify the passwords match
			if (textBoxPassword.Text != textBoxPasswordConfirm.Text)
			{
				errorProviderSystemProperties.SetError((TextBox)sender, "This password entry does not match the password above");
				e.Cancel = true;
			}
			else
				errorProviderSystemProperties.SetError((TextBox)sender, "");
		}

		/// <summary>
		/// Warns without cancelling when LCD passwords are on and the password holds a lowercase
		/// letter; the user can still leave the checkbox.
		/// </summary>
		private void checkBoxLCDPasswords_Validating(object sender, System.ComponentModel.CancelEventArgs e)
		{
            // Unanchored, so any single lowercase ASCII letter anywhere matches: "ABc1" matches,
            // "ABC1" does not.
            string regex = @"[a-z]+";
            System.Text.RegularExpressions.Regex regx = new System.Text.RegularExpressions.Regex(regex);
            if (regx.IsMatch(this.textBoxPassword.Text) && this.checkBoxLCDPasswords.Checked)
			{
				errorProviderSystemProperties.SetError((CheckBox)sender, "The password contains lowercase letters.\nThe LCD screen does not allow lowercase letters. Either change your password or deselect this checkbox");
				// This message box appears each time validation runs while the condition holds.
				MessageBox.Show(
                    this, 
					"The LCD Screen on the Multiflex does not allow lowercase letters.\nThe password contains one or more lowercase letters, therefore you will not be able to login via the LCD screen.\nIt is recommended that you change the password or deselect the 'Force LCD Login' checkbox", 
					"Input Warning", 
					MessageBoxButtons.OK, 
					MessageBoxIcon.Warning );
			}
			else
                errorProviderSystemProperties.SetError((CheckBox)sender, "");
		}
		/// <summary>
		/// After a valid password, focus moves to the confirm box, and from there to the LCD
		/// checkbox, so the lowercase check runs when the user leaves it.
		/// </summary>
		private void textBoxPassword_Validated(object sender, System.EventArgs e)
		{
			textBoxPasswordConfirm.Focus();
		}

		private void textBoxPasswordConfirm_Validated(object sender, System.EventArgs e)
		{
			checkBoxLCDPasswords.Focus();
		}

		/// <summary>
		/// Accepts digits and the characters - . + # only; the '*' quantifier makes an empty number
		/// valid as well.
		/// </summary>
		private void textBoxDialOutNumber_Validating(object sender, System.ComponentModel.CancelEventArgs e)
		{
            string regex = @"^[0-9\-\.\+\#]*$";
            System.Text.RegularExpressions.Regex r = new System.Text.RegularExpressions.Regex(regex);
			if (r.IsMatch(((TextBox)sender).Text))
				errorProviderSystemProperties.SetError((TextBox)sender, "");
			else
			{
				errorProviderSystemProperties.SetError((TextBox)sender, "Invalid phone number\nPhone number can only contain numbers, decimal, dash, plus sign, and pound sign\n(0-9 . - + #)");
				e.Cancel = true;
			}
		}

		/// <summary>
		/// Mirrors the controller's date in the calendar and its time in the label; 14:05:09 is
		/// shown as "2:05:09 PM" with the culture's AM/PM designator.
		/// </summary>
		private void timerControllerClock_Tick(object sender, System.EventArgs e)
        {
            // Display the controller's date and time
            monthCalendarControllerDate.SelectionStart = controller.Date;
            labelControllerTime.Text = controller.Date.ToString("h:mm:ss tt");
		}


		/// <summary>
		/// Stopping the timer keeps the next tick from overwriting the date the user is choosing;
		/// the click also marks the form dirty.
		/// </summary>
		private void clock_MouseDown(object sender, System.Windows.Forms.MouseEventArgs e)
		{
			timerControllerClock.Stop();
            EnableApplyButton(sender, e);
		}

        /// <summary>
        /// The timer restarts only through this handler, which CommitChanges attaches, so after a
        /// mouse-down the clock stays frozen until the controller raises OnSystemPropertyChange.
        /// </summary>
        private void controller_OnSystemPropertyChange(object sender, EventArgs e)
        {
            // Update the clock when a property changes from the FrontPanelForm
            timerControllerClock.Start();
        }

        /// <summary>
        /// Opens the clock editor modally on the same controller object; this form's fields are not
        /// reloaded when it closes.
        /// </summary>
        private void buttonOpenClockEditor_Click(object sender, EventArgs e)
        {
            DateAndTimeProperties dateAndTimeEditor = new DateAndTimeProperties(controller);
            dateAndTimeEditor.ShowDialog();
        }

		/// <summary>
		/// Asks for confirmation, then clears one system alarm; on success InitializeSystemAlarmTab
		/// also reloads the tab's checkboxes from the controller, replacing any unapplied changes
		/// there.
		/// </summary>
		private void ClearAdminAlarm(Torlelio.Seldatix.Controller.MultiflexAdminAlarmProperty.IndexNames indexName)
		{
            DialogResult result =
			    MessageBox.Show(
			        this,
			        "Are you sure you want to clear this alarm?",
			        "Clear Alarm Confirmation",
			        MessageBoxButtons.YesNo,
			        MessageBoxIcon.Question
				    );

            if (result == DialogResult.Yes)
            {
                if (controller.ClearAdminAlarm(indexName))
                    InitializeSystemAlarmTab();
                else
				    MessageBox.Show(
					    this, 
					    "An error occurred clearing the alarm", 
					    "Clear Alarm Error",
					    MessageBoxButtons.OK,
					    MessageBoxIcon.Error
					    );
            }

		}

		#region Admin Tab Clear Alarm Buttons
		/// <summary>
		/// Each clear button passes the one IndexNames value that matches its alarm to
		/// ClearAdminAlarm.
		/// </summary>
		private void buttonClearAlarmRelay15Fuse_Click(object sender, System.EventArgs e)
		{
			this.ClearAdminAlarm(Torlelio.Seldatix.Controller.MultiflexAdminAlarmProperty.IndexNames.Relay1Thru5Fuse);
		}

		private void buttonClearAlarmRelay610Fuse_Click(object sender, System.EventArgs e)
		{
			this.ClearAdminAlarm(Torlelio.Seldatix.Controller.MultiflexAdminAlarmProperty.IndexNames.Relay6Thru10Fuse);
		}

		private void buttonClearAlarmInternal25V_Click(object sender, System.EventArgs e)
		{
			this.ClearAdminAlarm(Torlelio.Seldatix.Controller.MultiflexAdminAlarmProperty.IndexNames.Internal25V);
		}

		private void buttonClearAlarmExternalSupply15V_Click(object sender, System.EventArgs e)
		{
			this.ClearAdminAlarm(Torlelio.Seldatix.Controller.MultiflexAdminAlarmProperty.IndexNames.ExternalSupply15V);
		}

		private void buttonClearAlarmPowerOnFault_Click(object sender, System.EventArgs e)
		{
			this.ClearAdminAlarm(Torlelio.Seldatix.Controller.MultiflexAdminAlarmProperty.IndexNames.PowerOnFault);
		}

		private void buttonClearAlarmRelaySupply12V_Click(object sender, System.EventArgs e)
		{
			this.ClearAdminAlarm(Torlelio.Seldatix.Controller.MultiflexAdminAlarmProperty.IndexNames.RelaySupply12V);
		}

		#endregion

	}
}
