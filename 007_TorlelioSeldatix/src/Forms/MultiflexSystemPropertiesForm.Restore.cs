/*
 * Saves the form's configuration dataset to a read-only .txc XML file, lists the saved .txc files,
 * and restores a chosen file onto the connected controller. Saving checks the name, falls back to
 * the Seldatix root directory if the save directory cannot be created, and will not overwrite an
 * existing file. Listing reads each file's description and firmware version as XML and marks
 * whether that firmware matches the controller's; the same test enables or disables the Restore
 * button. Restoring asks for two confirmations, then runs a fixed sequence of steps against the
 * shared controller object and dataset. The sequence stops at the first failing step, and
 * controller.RestoreInProcess stays true until it ends.
 */
namespace Torlelio.Seldatix.Forms {
    using System;
    using System.IO;
    using System.Windows.Forms;
    using System.Xml;
    using Torlelio.Seldatix.Controller;
    
    
    public partial class MultiflexSystemPropertiesForm : Form {
        
        /// <summary>
        /// Only warns: when the current user lacks write access to the path, it shows the helper's
        /// guidance and returns. Callers still continue, so a later write can fail and must handle
        /// its own exception.
        /// </summary>
        private void CheckDirectoryPermissions(string path)
        {
            UnauthorizedAccessExceptionHelper uaeh = new UnauthorizedAccessExceptionHelper();
            if (!uaeh.CurrentUserHasWriteAccessToDirectory(path))
            {
                uaeh.ShowHelp(path);
            }
        }
        
        /// <summary>
        /// Writes the dataset to "&lt;name&gt;.txc" in the save directory, or in the root directory
        /// if the save directory cannot be created. Any rejection (invalid characters, existing
        /// file, write error) is reported in a message box and leaves the disk unchanged before the
        /// write. For example, the name "Plant A" gives the file "Plant A.txc" in that directory.
        /// </summary>
        private void SaveConfigurationFileToDisk()
        {
            string fileName = this.textBoxConfigurationName.Text;
            // The name is used unchanged as the file name with ".txc" appended, so it may hold no
            // character that a file name cannot (a path separator included).
            if ((fileName.IndexOfAny(Path.GetInvalidFileNameChars())) >= 0)
            {
                MessageBox.Show("The file name you have entered contains one or more invalid characters.\rPlease enter a new name.", "File Name Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }
            string path = this.saveAndRestoreDirectoryPath;
            if (!Directory.Exists(path))
            {
                try
                {
                    Directory.CreateDirectory(path);
                }
                catch
                {
                    // If the directory cannot be created, the file goes to the Seldatix root
                    // directory instead.
                    path = seldatixRootDirectoryPath;
                    MessageBox.Show(("Seldatix could not create a Save And Restore directory.\rThe configuration file will be saved to " + seldatixRootDirectoryPath), "System.IO Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                }
            }
            string fullPath = Path.Combine(path, (fileName + ".txc"));
            // The permission check runs before the existence check and never stops the save. If
            // access is denied, the write below throws and the catch reports it.
            this.CheckDirectoryPermissions(path);
            // Existing files are never replaced. Saved files are also marked read-only, so the
            // user has to pick a new name each time.
            if (File.Exists(fullPath))
            {
                MessageBox.Show("A file with the name you specified already exists. Specify a different file name.", "Error Naming File", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                return;
            }
            try
            {
                // The whole dataset goes out as XML. This includes the DocumentInfo/Description
                // and Controller/FirmwareVersion elements that the list view later reads back.
                this.multiflexConfigurationSchema1.WriteXml(fullPath);
                // The file is marked read-only only after a successful write. If the write throws,
                // the catch runs and this line is skipped.
                File.SetAttributes(fullPath, FileAttributes.ReadOnly);
                // The Save and Restore tab is re-initialized after the file exists, so the new
                // file can appear in the saved-files list.
                this.InitializeSaveAndRestoreTab();
                MessageBox.Show(("The configuration file was successfully saved.\r\n\r\nPath to file: " + fullPath), "Save And Restore", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            catch (System.Exception ex)
            {
                // Concatenating the exception puts its full ToString(), stack trace included, into
                // the message.
                MessageBox.Show(("An error occurred saving your file.\r\n" + ex), "Error Saving File", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }
        
        /// <summary>
        /// Shared Validating handler for the configuration text boxes; the sender is cast to
        /// TextBox, so it must only be wired to TextBox controls. Example: "   " trims to an empty
        /// string while TextLength is 3, so the box is flagged. "abc" is flagged only if
        /// ContainsHTMLChars reports it.
        /// </summary>
        private void textBoxConfiguration_Validating(object sender, System.ComponentModel.CancelEventArgs e)
        {
            TextBox txt = ((TextBox)(sender));
            string value = txt.Text.Trim();
            // Text is trimmed first, so a whitespace-only entry is rejected. An empty box is left
            // alone (Save stays disabled for it), as closing the form validates every box.
            // Cancelling keeps focus on the box until it is valid.
            if ((((value.Length < 1) && (txt.TextLength > 0)) 
                        || this.ContainsHTMLChars(value)))
            {
                this.errorProviderSystemProperties.SetError(txt, "Invalid text");
                e.Cancel = true;
            }
            else
            {
                // An empty string clears the error icon that an earlier failed validation left on
                // this box.
                this.errorProviderSystemProperties.SetError(txt, "");
            }
        }
        
        /// <summary>
        /// Save is enabled only while both the name and the description boxes hold at least one
        /// character. Whitespace counts here, because TextLength is raw; the Validating handler is
        /// what rejects whitespace-only text.
        /// </summary>
        private void textBoxConfiguration_TextChanged(object sender, System.EventArgs e)
        {
            if (((this.textBoxConfigurationName.TextLength > 0) 
                        && (this.textBoxConfigurationDescription.TextLength > 0)))
            {
                this.buttonSaveConfiguration.Enabled = true;
            }
            else
            {
                this.buttonSaveConfiguration.Enabled = false;
            }
        }
        
        /// <summary>
        /// Appends one row per *.txc file in dirPath and never clears the list, so callers must
        /// clear it first to avoid duplicates. Subitem order is fixed and read by position
        /// elsewhere: 0 file name, 1 description, 2 firmware version, 3 creation time, 4 full path.
        /// </summary>
        private void GetConfigurationFiles(string dirPath)
        {
            DirectoryInfo di = new DirectoryInfo(dirPath);
            // Only the top directory is searched. A missing directory makes GetFiles throw, and
            // this method does not catch that.
            FileInfo[] cFiles = di.GetFiles("*.txc");
            foreach (FileInfo fi in cFiles)
            {
                ListViewItem aListViewItem = new ListViewItem(fi.Name);
                this.listViewSavedConfigFiles.Items.Add(aListViewItem);
                aListViewItem.SubItems.Add(this.GetConfigFileDescription(fi.FullName));
                aListViewItem.SubItems.Add(this.GetFirmwareVersionFromTxcFile(fi.FullName));
                aListViewItem.SubItems.Add(fi.CreationTime.ToString());
                aListViewItem.SubItems.Add(fi.FullName);
                // The firmware version is read from the file a second time for the icon. Image 1
                // marks a file the controller can take, and image 2 marks one it cannot.
                if (this.ControllerTypesMatch(this.GetFirmwareVersionFromTxcFile(fi.FullName)))
                {
                    aListViewItem.ImageIndex = 1;
                }
                else
                {
                    aListViewItem.ImageIndex = 2;
                }
            }
        }
        
        /// <summary>
        /// Compares only whether "M14" and whether "PR10" occur (case-sensitive) in each version
        /// string; the rest of the text is ignored. Example: file "A-M14-PR10" vs controller
        /// "B-M14" passes the M14 test (both true) and fails the PR10 test (true vs false), so the
        /// result is false. Two strings with neither marker always match.
        /// </summary>
        private bool ControllerTypesMatch(string firmwareVersion)
        {
            string txcFirmwareVer = firmwareVersion;
            // The controller's firmware string is read on each call, so the result follows
            // whichever controller is currently assigned to the form.
            string masterControllerFirmwareVer = controller.FirmwareVersion;
            bool txcContainsM14 = false;
            bool txcContainsPR10 = false;
            bool masterControllerContainsM14 = false;
            bool masterControllerContainsPR10 = false;
            if ((txcFirmwareVer.IndexOf("M14") >= 0))
            {
                txcContainsM14 = true;
            }
            if ((masterControllerFirmwareVer.IndexOf("M14") >= 0))
            {
                masterControllerContainsM14 = true;
            }
            // Returns false as soon as the M14 flags differ, so the PR10 test runs only when the
            // M14 flags agree.
            if ((txcContainsM14 != masterControllerContainsM14))
            {
                return false;
            }
            if ((txcFirmwareVer.IndexOf("PR10") >= 0))
            {
                txcContainsPR10 = true;
            }
            if ((masterControllerFirmwareVer.IndexOf("PR10") >= 0))
            {
                masterControllerContainsPR10 = true;
            }
            if ((txcContainsPR10 != masterControllerContainsPR10))
            {
                return false;
            }
            return true;
        }
        
        /// <summary>
        /// Returns the FirmwareVersion text of the last Controller element in the file, or "" if
        /// there is none. Any failure returns the string "Error", including an unreadable file, bad
        /// XML, or a Controller element without a FirmwareVersion child (the indexer gives null, so
        /// InnerText throws). ControllerTypesMatch then tests that "Error" text like any other
        /// version.
        /// </summary>
        private string GetFirmwareVersionFromTxcFile(string txc)
        {
            string getFirmwareVersion = "";
            try
            {
                XmlTextReader aXmlTextReader = new XmlTextReader(txc);
                // A null resolver stops the reader from fetching external DTDs or entities while
                // loading the file.
                aXmlTextReader.XmlResolver = null;
                XmlDocument aXmlDocument = new XmlDocument();
                aXmlDocument.Load(aXmlTextReader);
                XmlNodeList anXmlNodeList = aXmlDocument.GetElementsByTagName("Controller");
                // Each match overwrites the previous one, so with several Controller elements the
                // last one wins.
                foreach (System.Xml.XmlNode xmlNode in anXmlNodeList)
                {
                    getFirmwareVersion = xmlNode["FirmwareVersion"].InnerText;
                }
            }
            catch
            {
                getFirmwareVersion = "Error";
            }
            return getFirmwareVersion;
        }
        
        /// <summary>
        /// Same pattern as GetFirmwareVersionFromTxcFile, applied to DocumentInfo/Description. It
        /// gives the last description found, "" when no DocumentInfo element exists, and a fixed
        /// error sentence on any failure.
        /// </summary>
        private string GetConfigFileDescription(string txc)
        {
            string getConfigFileDescription = "";
            try
            {
                XmlTextReader aXmlTextReader = new XmlTextReader(txc);
                aXmlTextReader.XmlResolver = null;
                XmlDocument aXmlDocument = new XmlDocument();
                aXmlDocument.Load(aXmlTextReader);
                XmlNodeList anXmlNodeList = aXmlDocument.GetElementsByTagName("DocumentInfo");
                foreach (System.Xml.XmlNode xmlNode in anXmlNodeList)
                {
                    getConfigFileDescription = xmlNode["Description"].InnerText;
                }
            }
            catch
            {
                getConfigFileDescription = "Error retrieving Description from file";
            }
            return getConfigFileDescription;
        }
        
        /// <summary>
        /// Enables Restore only when the selected file's firmware column (subitem 2) matches the
        /// controller. When the selection becomes empty, SelectedItems[0] throws and the empty
        /// catch leaves the button in its previous state.
        /// </summary>
        private void listViewSavedConfigFiles_SelectedIndexChanged(object sender, System.EventArgs e)
        {
            try
            {
                if (this.ControllerTypesMatch(this.listViewSavedConfigFiles.SelectedItems[0].SubItems[2].Text))
                {
                    this.buttonRestoreConfiguration.Enabled = true;
                }
                else
                {
                    this.buttonRestoreConfiguration.Enabled = false;
                }
            }
            catch { }
        }
        
        /// <summary>
        /// Restore steps run strictly in this order. Input and output changes are written into
        /// controller.Inputs/Outputs after the dataset is loaded, and only then are the enabled
        /// items sent and the rest disabled. Each step advances the progress bar once. A failure
        /// closes the progress form, shows which step failed and returns, leaving the earlier
        /// steps' effects in place. The flag is cleared in the finally block, so it resets on
        /// success, on an early return and on any exception.
        /// </summary>
        private void DoRestoreProcess()
        {
            // This flag is set before anything else runs, and the finally block below clears it on
            // every exit path.
            controller.RestoreInProcess = true;
            try
            {
                frmProgress progressForm = new frmProgress();
                progressForm.Minimum = 0;
                // The bar is bounded at 0..18 and grows by one per completed step.
                progressForm.Maximum = 18;
                progressForm.Title = "Controller Restore in Progress";
                progressForm.Show();
                progressForm.Status = "Loading .txc file...";
                try
                {
                    // This must come first: the input-type comparison and the later sync steps
                    // read multiflexConfigurationSchema1.
                    this.LoadTxcFileIntoDataSet();
                    progressForm.Increment();
                }
                catch
                {
                    progressForm.Close();
                    return;
                }
                progressForm.Status = "Enabling all I/O on physical controller...";
                try
                {
                    // All I/O is enabled on the physical controller before the sensor types are
                    // downloaded. The comparison step then reads those downloaded types from
                    // controller.Inputs.
                    this.EnableAllIOOnPhysicalController();
                    progressForm.Increment();
                }
                catch (System.Exception ex)
                {
                    progressForm.Close();
                    MessageBox.Show(this, ("An error occurred attempting to enable all IO\'s on the physical controller.\r\n\r\nAborting Controller Restore\r\n\r\n" + ex), "Controller Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
                progressForm.Status = "Downloading Sensor Input Types...";
                try
                {
                    this.DownloadSensorType();
                    progressForm.Increment();
                }
                catch (System.Exception ex)
                {
                    progressForm.Close();
                    MessageBox.Show(this, ("An error occurred attempting to download Sensor Input Types from physical controller.\r\n\r\n" + ex + "\r\n\r\nAborting Controller Restore"), "Controller Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
                progressForm.Status = "Initializing Outputs on physical controller...";
                try
                {
                    // Outputs are initialized on the controller before any input or output
                    // configuration is sent.
                    this.RemoveOutputConfiguration();
                    progressForm.Increment();
                }
                catch (System.Exception ex)
                {
                    progressForm.Close();
                    MessageBox.Show(this, ("An error occurred attempting to initialize Outputs on the physical controller.\r\n\r\n" + ex + "\r\n\r\nAborting Controller Restore"), "Controller Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
                progressForm.Status = "Checking Input Card Types...";
                try
                {
                    // A mismatch is reported like an error and ends the restore before any virtual
                    // I/O or output settings are changed.
                    if ((this.CompareInputSensorTypes() == false))
                    {
                        progressForm.Close();
                        MessageBox.Show(this, "The Input Card Types on the physical controller do not match the Input Card Types in the Configuration File." +
                                "\r\n\r\nTo configure the physical controller with the .txc file you must first install the correct Sens" +
                                "or Inputs in the correct I/O location.\r\n\r\nAborting Controller Restore", "Controller Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                        progressForm.Close();
                        return;
                    }
                    else
                    {
                        progressForm.Increment();
                    }
                }
                catch (System.Exception ex)
                {
                    progressForm.Close();
                    MessageBox.Show(this, ("An error occurred attempting to compare Input Card Types.\r\n\r\n" + ex + "\r\n\r\nAborting Controller Restore"), "Controller Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
                progressForm.Status = "Initialize virtual I/O\'s...";
                try
                {
                    // The Enabled flag is cleared on every listed input and output type before the
                    // sync step. As a result, the only enabled items when the Restore* steps run
                    // are the ones re-enabled by the steps in between.
                    this.DisableAllVirtualIO();
                    progressForm.Increment();
                }
                catch (System.Exception ex)
                {
                    progressForm.Close();
                    MessageBox.Show(this, ("An error occurred attempting to initialize virtual IO\'s.\r\n\r\n" + ex + "\r\n\r\nAborting Controller Restore"), "Controller Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
                progressForm.Status = "Load .txc file into virtual controller...";
                try
                {
                    // The dataset loaded in the first step is moved into the controller's virtual
                    // inputs and outputs here, so it has to run after DisableAllVirtualIO.
                    this.SyncVirtualControllerWithTxcData();
                    progressForm.Increment();
                }
                catch (System.Exception ex)
                {
                    progressForm.Close();
                    MessageBox.Show(this, ("An error occurred attempting to load the .txc Configuration File.\r\n\r\n" + ex + "\r\n\r\nAborting Controller Restore"), "Controller Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
                progressForm.Status = "Load Current Loop Outputs...";
                try
                {
                    this.SyncCurrentLoopOutputs();
                    progressForm.Increment();
                }
                catch (System.Exception ex)
                {
                    progressForm.Close();
                    MessageBox.Show(this, ("An error occurred attempting to load Current Loop Outputs.\r\n\r\n" + ex + "\r\n\r\nAborting Controller Restore"), "Controller Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
                progressForm.Status = "Configure Relay Special Control...";
                try
                {
                    this.SyncSpecialControl();
                    progressForm.Increment();
                }
                catch (System.Exception ex)
                {
                    progressForm.Close();
                    MessageBox.Show(this, ("An error occurred attempting to configure Relay Special Control.\r\n\r\n" + ex + "\r\n\r\nAborting Controller Restore"), "Controller Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
                progressForm.Status = "Configure Output dependencies...";
                try
                {
                    // Output dependencies are set before input dependencies, and both are set
                    // before any configuration is sent to the controller.
                    this.SetOutputDependencies();
                    progressForm.Increment();
                }
                catch (System.Exception ex)
                {
                    progressForm.Close();
                    MessageBox.Show(this, ("An error occurred attempting to configure Output dependencies.\r\n\r\n" + ex + "\r\n\r\nAborting Controller Restore"), "Controller Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
                progressForm.Status = "Configure Input dependencies...";
                try
                {
                    this.SetInputDependencies();
                    progressForm.Increment();
                }
                catch (System.Exception ex)
                {
                    progressForm.Close();
                    MessageBox.Show(this, ("An error occurred attempting to configure Input dependencies.\r\n\r\n" + ex + "\r\n\r\nAborting Controller Restore"), "Controller Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
                progressForm.Status = "Restoring Contacts and Meters...";
                try
                {
                    // These four steps send only enabled items, by group: contacts and meters,
                    // analog sensors, relays, then 4-20mA outputs.
                    this.RestoreContactsAndMeters();
                    progressForm.Increment();
                }
                catch (System.Exception ex)
                {
                    progressForm.Close();
                    MessageBox.Show(this, ("An error occurred attempting to restore Contacts and Meters .\r\n\r\n" + ex + "\r\n\r\nAborting Controller Restore"), "Controller Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
                progressForm.Status = "Restoring Analog Sensors...";
                try
                {
                    this.RestoreAnalogSensors();
                    progressForm.Increment();
                }
                catch (System.Exception ex)
                {
                    progressForm.Close();
                    MessageBox.Show(this, ("An error occurred attempting to restore Analog Sensors .\r\n\r\n" + ex + "\r\n\r\nAborting Controller Restore"), "Controller Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
                progressForm.Status = "Restoring Relay Outputs...";
                try
                {
                    this.RestoreRelayOutputs();
                    progressForm.Increment();
                }
                catch (System.Exception ex)
                {
                    progressForm.Close();
                    MessageBox.Show(this, ("An error occurred attempting to restore Relay Outputs .\r\n\r\n" + ex + "\r\n\r\nAborting Controller Restore"), "Controller Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
                progressForm.Status = "Restoring 4-20mA Outputs...";
                try
                {
                    this.Restore420Outputs();
                    progressForm.Increment();
                }
                catch (System.Exception ex)
                {
                    progressForm.Close();
                    MessageBox.Show(this, ("An error occurred attempting to restore 4-20mA Outputs .\r\n\r\n" + ex + "\r\n\r\nAborting Controller Restore"), "Controller Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
                progressForm.Status = "Restoring System Level Properties...";
                try
                {
                    this.RestoreSystemProperties();
                    progressForm.Increment();
                }
                catch (System.Exception ex)
                {
                    progressForm.Close();
                    MessageBox.Show(this, ("An error occurred attempting to restore System Level Properties .\r\n\r\n" + ex + "\r\n\r\nAborting Controller Restore"), "Controller Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
                progressForm.Status = "Disabling non-used I/O...";
                try
                {
                    // This step runs last. Whatever is still disabled in controller.Inputs/Outputs
                    // after the sync is disabled on the controller.
                    this.DisableUnusedIO();
                    progressForm.Increment();
                }
                catch (System.Exception ex)
                {
                    progressForm.Close();
                    MessageBox.Show(this, ("An error occurred attempting to disable non-used IO.\r\n\r\n" + ex + "\r\n\r\nAborting Controller Restore"), "Controller Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                    return;
                }
                progressForm.Close();
                // The user is told to reconnect after a restore, because the session's controller
                // state was rewritten during the restore.
                MessageBox.Show(this, "Controller Restore has been completed.\r\n\r\nIf you want to continue working with the controller," +
                        " please disconnect from the controller and then reconnect.", "Controller Restore Completed", MessageBoxButtons.OK, MessageBoxIcon.Information);
            }
            catch (System.Exception ex)
            {
                // This outer catch handles failures outside the per-step blocks, such as creating
                // or showing the progress form. The progress form is not closed here.
                MessageBox.Show(("An error occurred in the Configuration Restore Process.\r\n\r\nErorr Message:\r\n" + ex), "Controller Restore", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
            finally
            {
                controller.RestoreInProcess = false;
            }
        }
        
        /// <summary>
        /// Loads the file at the selected row's full-path column into the dataset, replacing what
        /// it held. Restore runs only through the Restore button, which only a matching selection
        /// enables, so a row is expected to be selected.
        /// </summary>
        private void LoadTxcFileIntoDataSet()
        {
            string txcFile = "";
            try
            {
                // The dataset is cleared first so rows from the file are not merged with the
                // current configuration. Errors are shown here and then rethrown, so
                // DoRestoreProcess stops the restore.
                this.multiflexConfigurationSchema1.Clear();
                // Subitem 4 holds the full path written by GetConfigurationFiles; the visible name
                // in subitem 0 would not locate the file.
                txcFile = this.listViewSavedConfigFiles.SelectedItems[0].SubItems[4].Text;
                this.multiflexConfigurationSchema1.ReadXml(txcFile);
            }
            catch (System.Exception ex)
            {
                MessageBox.Show(this, ("An error occurred loading the .txc file\r\n\r\n" + ex), "Controller Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                throw;
            }
        }
        
        private void EnableAllIOOnPhysicalController()
        {
            controller.EnableAllIO();
        }
        
        private void DownloadSensorType()
        {
            controller.DownloadSensorType();
        }
        
        /// <summary>
        /// Checks every Input row of the dataset and keeps going after a mismatch, so the result is
        /// false if any row fails; with no rows it is true. Example: a file row at a given location
        /// with a sensor type that differs from the controller's sensor input at that location
        /// gives false. The same row typed CalculatedValue or Unused is accepted whatever the
        /// controller has there.
        /// </summary>
        private bool CompareInputSensorTypes()
        {
            bool compareInputs = true;
            for (int i = 0; (i < multiflexConfigurationSchema1.Input.Rows.Count); i++)
            {
                string inputLocationString = multiflexConfigurationSchema1.Input[i].Location;
                string sensorTypeString = multiflexConfigurationSchema1.Input[i].SensorType;
                // IsDefined is case-sensitive, so a type string that differs from an enum name
                // only in case counts as unknown and fails the check. Parse's ignoreCase therefore
                // never changes the outcome.
                if (System.Enum.IsDefined(typeof(MultiflexSeriesController.SensorType), sensorTypeString))
                {
                    // make enum of the sensor type to be enabled in txc file
                    MultiflexSeriesController.SensorType sensorTypeToBeEnabled = ((MultiflexSeriesController.SensorType)(System.Enum.Parse(typeof(MultiflexSeriesController.SensorType), sensorTypeString, true)));
                    for (int j = 0; (j < controller.Inputs.Count); j++)
                    {
                        // Only inputs whose exact runtime type is MultiflexSensorInput are
                        // compared; subclasses do not pass this test.
                        if ((controller.Inputs[j].GetType() == typeof(MultiflexSensorInput)))
                        {
                            MultiflexSensorInput sensorInput = ((MultiflexSensorInput)(controller.Inputs[j]));
                            // A mismatch needs the same location (compared as strings) plus a
                            // differing type, and the file's type must not be CalculatedValue or
                            // Unused. File rows with no sensor input at their location are not
                            // rejected.
                            if (((sensorInput.Location.ToString() == inputLocationString) 
                                        && ((sensorTypeToBeEnabled != MultiflexSeriesController.SensorType.CalculatedValue) 
                                        && ((sensorTypeToBeEnabled != MultiflexSeriesController.SensorType.Unused) 
                                        && (sensorInput.SensorType != sensorTypeToBeEnabled)))))
                            {
                                compareInputs = false;
                            }
                        }
                    }
                }
                else
                {
                    // A sensor type name the enum does not define makes the whole check fail.
                    compareInputs = false;
                }
            }
            return compareInputs;
        }
        
        /// <summary>
        /// Clears Enabled on each input and output whose exact type is in the lists below, then
        /// stores the item back at the same index. Other types keep their flag. Only the in-memory
        /// controller collections are changed; nothing is sent here.
        /// </summary>
        private void DisableAllVirtualIO()
        {
            for (int i = 0; (i < controller.Inputs.Count); i++)
            {
                if ((controller.Inputs[i].GetType() == typeof(MultiflexInput)))
                {
                    MultiflexInput io = ((MultiflexInput)(controller.Inputs[i]));
                    io.Enabled = false;
                    controller.Inputs[i] = io;
                }
                else if ((controller.Inputs[i].GetType() == typeof(MultiflexSensorInput)))
                {
                    MultiflexInput io = ((MultiflexSensorInput)(controller.Inputs[i]));
                    io.Enabled = false;
                    controller.Inputs[i] = io;
                }
                else if ((controller.Inputs[i].GetType() == typeof(MultiflexMeterInput)))
                {
                    MultiflexInput io = ((MultiflexMeterInput)(controller.Inputs[i]));
                    io.Enabled = false;
                    controller.Inputs[i] = io;
                }
                else if ((controller.Inputs[i].GetType() == typeof(MultiflexSensorMeterInput)))
                {
                    MultiflexInput io = ((MultiflexSensorMeterInput)(controller.Inputs[i]));
                    io.Enabled = false;
                    controller.Inputs[i] = io;
                }
                else if ((controller.Inputs[i].GetType() == typeof(MultiflexContactInput)))
                {
                    MultiflexInput io = ((MultiflexContactInput)(controller.Inputs[i]));
                    io.Enabled = false;
                    controller.Inputs[i] = io;
                }
            }
            // Only relay and current-loop outputs are handled, and matching is by exact type, as
            // for the inputs.
            for (int i = 0; (i < controller.Outputs.Count); i++)
            {
                if ((controller.Outputs[i].GetType() == typeof(MultiflexRelayOutput)))
                {
                    MultiflexOutput io = ((MultiflexRelayOutput)(controller.Outputs[i]));
                    io.Enabled = false;
                    controller.Outputs[i] = io;
                }
                else if ((controller.Outputs[i].GetType() == typeof(MultiflexCurrentLoopOutput)))
                {
                    MultiflexOutput io = ((MultiflexCurrentLoopOutput)(controller.Outputs[i]));
                    io.Enabled = false;
                    controller.Outputs[i] = io;
                }
            }
        }
        
        private void RemoveOutputConfiguration()
        {
            controller.InitializeAllOutputs();
        }
        
        /// <summary>
        /// Sends only enabled inputs whose exact type is MultiflexContactInput or
        /// MultiflexMeterInput, one UpdateInput call each. Disabled ones are left for
        /// DisableUnusedIO.
        /// </summary>
        private void RestoreContactsAndMeters()
        {
            for (int i = 0; (i < controller.Inputs.Count); i++)
            {
                if (((controller.Inputs[i].GetType() == typeof(MultiflexContactInput)) 
                            || (controller.Inputs[i].GetType() == typeof(MultiflexMeterInput))))
                {
                    Input io = ((Input)(controller.Inputs[i]));
                    if (io.Enabled)
                    {
                        controller.UpdateInput(io);
                    }
                }
            }
        }
        
        /// <summary>
        /// Sends only enabled inputs whose exact type is MultiflexSensorInput.
        /// MultiflexSensorMeterInput does not match this exact-type test.
        /// </summary>
        private void RestoreAnalogSensors()
        {
            for (int i = 0; (i < controller.Inputs.Count); i++)
            {
                if ((controller.Inputs[i].GetType() == typeof(MultiflexSensorInput)))
                {
                    Input io = ((Input)(controller.Inputs[i]));
                    if (io.Enabled)
                    {
                        controller.UpdateInput(io);
                    }
                }
            }
        }
        
        /// <summary>
        /// Sends only enabled MultiflexRelayOutput items through UpdateOutput, one call each.
        /// </summary>
        private void RestoreRelayOutputs()
        {
            for (int i = 0; (i < controller.Outputs.Count); i++)
            {
                if ((controller.Outputs[i].GetType() == typeof(MultiflexRelayOutput)))
                {
                    Output io = ((Output)(controller.Outputs[i]));
                    if (io.Enabled)
                    {
                        controller.UpdateOutput(io);
                    }
                }
            }
        }
        
        /// <summary>
        /// Same as RestoreRelayOutputs, for MultiflexCurrentLoopOutput items only.
        /// </summary>
        private void Restore420Outputs()
        {
            for (int i = 0; (i < controller.Outputs.Count); i++)
            {
                if ((controller.Outputs[i].GetType() == typeof(MultiflexCurrentLoopOutput)))
                {
                    Output io = ((Output)(controller.Outputs[i]));
                    if (io.Enabled)
                    {
                        controller.UpdateOutput(io);
                    }
                }
            }
        }
        
        private void RestoreSystemProperties()
        {
            controller.UpdateSystemProperties();
        }
        
        /// <summary>
        /// Calls DisableIO once for every input and output, of any type, whose Enabled flag is
        /// still false after the earlier steps.
        /// </summary>
        private void DisableUnusedIO()
        {
            IO aIO;
            for (int i = 0; (i < controller.Inputs.Count); i++)
            {
                aIO = (controller.Inputs[i] as IO);
                if (aIO.Enabled == false)
                {
                    controller.DisableIO(aIO);
                }
            }
            for (int i = 0; (i < controller.Outputs.Count); i++)
            {
                aIO = (controller.Outputs[i] as IO);
                if (aIO.Enabled == false)
                {
                    controller.DisableIO(aIO);
                }
            }
        }
        
        /// <summary>
        /// Reads the file name from subitem 0 and asks twice before starting: Yes/No to confirm the
        /// file, then OK/Cancel after the precautions. Declining either prompt shows a cancellation
        /// notice and does nothing else. With no row selected, SelectedItems[0] throws and the
        /// catch reports it.
        /// </summary>
        private void buttonRestoreConfiguration_Click(object sender, System.EventArgs e)
        {
            try
            {
                string selectedFile = listViewSavedConfigFiles.SelectedItems[0].SubItems[0].Text;
                DialogResult dr = MessageBox.Show(this, ("You have selected the configuration file named " + (selectedFile 
                                + (".\r\n\r\nDo you really want to restore the controller \'" + (controller.Name 
                                + "\' with this configuration file?\r\n\r\nClick Yes to continue with the restore process.")))), "Controller Restore", MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                if ((dr == DialogResult.Yes))
                {
                    DialogResult dr2 = MessageBox.Show(this, "The Controller Restore process will begin.\r\n\r\nRecommended tasks to perform before cont" +
                            "inuing:\r\n1. Valve off flow sample-line and unplug all pumps\r\n2. Using your Multiflex Web Brows" +
                            "er, save the controller configuration to flash by going to System > Configure > Save Configuration.\r\n\r" +
                            "\nTo continue with Controller Restore, click OK, to cancel, click Cancel.\r\n\r\nDo not interrupt your " +
                            "connection during the Controller Restore proccess.", "Controller Restore", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning);
                    if ((dr2 == DialogResult.OK))
                    {
                        // DoRestoreProcess shows its own messages and catches its own exceptions,
                        // so the catch below mainly handles a missing selection or a failure in
                        // the prompts.
                        DoRestoreProcess();
                    }
                    else
                    {
                        MessageBox.Show(this, "Controller Restore has been cancelled", "Controller Restore", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }
                }
                else
                {
                    MessageBox.Show(this, "Controller Restore has been cancelled", "Controller Restore", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
            }
            catch (System.Exception ex)
            {
                MessageBox.Show(this, ("An error occurred retrieving the .txc file\r\n\r\n" + ex), "Controller Restore Error", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }
    }
}
