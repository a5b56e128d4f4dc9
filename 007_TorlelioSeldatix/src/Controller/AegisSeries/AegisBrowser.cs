/*
 * Hosts an embedded browser on an Aegis controller's web page and downloads the controller's
 * historical data for import into the local database. The three-argument constructor logs in with
 * a taco.cgi query carrying the URL-encoded password. The first completed page either leads to
 * reading the serial number and raising SerialNumberAvailable, or closes the form and raises
 * OnConnectionError. Download Data starts a BackgroundWorker that fetches system, input and output
 * blocks, converts them into a HistoricalDataSchema and passes that to the Multiflex processor.
 * Status and progress-bar updates from the worker are marshalled to the UI thread through Invoke.
 */
using System.Web;
using Microsoft.Win32;
using System.Windows.Forms;
using System.IO;
using System;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Text;
using System.Text.RegularExpressions;
using Torlelio.Seldatix.Controller.AegisSeries.Communications;
using Torlelio.Seldatix.Forms;
using Torlelio.Seldatix.Controller.AegisSeries;
using Torlelio.Seldatix.Database;

namespace Torlelio.Seldatix.Controller.AegisSeries
{
    public class AegisBrowser : Form
    {
        public delegate void SerialNumberAvailableHandler(object sender, EventArgs e);

        /// <summary>
        /// Raised by the first page-load handler, and only when the serial number read has exactly
        /// nine characters; handlers then read SerialNumber.
        /// </summary>
        public event SerialNumberAvailableHandler SerialNumberAvailable;
        public delegate void OnDisconnectHandler(object sender, EventArgs e);

        /// <summary>
        /// Raised when the user confirms Disconnect; the form takes no other action itself.
        /// </summary>
        public event OnDisconnectHandler OnDisconnect;
        public delegate void ConnectionErrorHandler(object sender, EventArgs e);
        /// <summary>
        /// Raised after the form has already been closed, when the first loaded page does not
        /// contain 'sn'.
        /// </summary>
        public event ConnectionErrorHandler OnConnectionError;

        /// <summary>
        /// Default address from the AegisAddress app setting on port 80. The three-argument
        /// constructor replaces it with the full login URL, and later requests strip its path and
        /// query to get back to the root.
        /// </summary>
        private Uri aegisUri = new Uri("http://" + System.Configuration.ConfigurationManager.AppSettings["AegisAddress"] + ":80");
        /// <summary>
        /// Stays empty until a loaded page yields a serial number.
        /// </summary>
        private string serialNumber = String.Empty;
        private Http http;
        private BackgroundWorker downloadDataThread;
        /// <summary>
        /// Holds the URL-encoded password and is set only when the login URL parses; it goes
        /// unchanged into every historical-data request.
        /// </summary>
        private string password;
        private frmProgress progress;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ToolBar toolBar1;
        private System.Windows.Forms.ToolBarButton toolBarButtonDisconnect;
        private System.Windows.Forms.ToolBarButton toolBarButtonDownloadData;
        private System.Windows.Forms.ToolBarButton toolBarButtonSelectLiveView;
        private System.Windows.Forms.ImageList imageList;
        private System.Windows.Forms.WebBrowser wbAegis;
        private System.Windows.Forms.StatusStrip statusStrip1;
        private System.Windows.Forms.ToolStripProgressBar tspbDataDownloading;
        private System.Windows.Forms.ToolStripStatusLabel toolStripStatusLabel1;

        public Uri AegisUri
        {
            get { return aegisUri; }
            set { aegisUri = value; }
        }

        public string Password
        {
            get { return password; }
            set { password = value; }
        }

        public string SerialNumber
        {
            get { return serialNumber; }
        }

        /// <summary>
        /// Wires the worker and the timeout handler. Used on its own, the browser shows the
        /// designer's AegisAddress page and no login handler is attached.
        /// </summary>
        public AegisBrowser()
        {
            InitializeComponent();
            http = new Http();

            downloadDataThread = new BackgroundWorker();
            downloadDataThread.DoWork += new DoWorkEventHandler(downloadDataThread_DoWork);

            http.OnRequestTimedOut += new Http.OnRequestTimedOutHandler(RequestTimedOut);

            wbAegis.ScriptErrorsSuppressed = true;
        }

        private void RequestTimedOut(object sender, EventArgs e)
        {
            MessageBox.Show("The Aegis controller is taking too long to respond to a request.");
        }

        public AegisBrowser(Uri ipAddress, string password, string controllerName)
            : this()
        {
            this.Text = controllerName;
            password = HttpUtility.UrlEncode(password);
            string url = ipAddress.ToString() + "taco.cgi?F0=CL&F1=" + password;
            Uri result;
            if (Uri.TryCreate(url, UriKind.Absolute, out result))
            {
                // Subscribing before setting Url lets the handler see the first completed page.
                wbAegis.DocumentCompleted += new WebBrowserDocumentCompletedEventHandler(wbAegis_DocumentCompleted);
                wbAegis.Url = result;
                this.aegisUri = result;
                this.password = password;
            }
            else
            {
                MessageBox.Show("Invalid IP Address", "Communications Error", MessageBoxButtons.OK);
            }

        }

        /// <summary>
        /// Judges the login from the first completed page: any text containing 'sn' counts as
        /// success. Both branches unsubscribe, so later navigations, including the move to the root
        /// page below, don't re-enter. Removing a new delegate instance works because delegates
        /// compare equal by target and method.
        /// </summary>
        private void wbAegis_DocumentCompleted(object sender, WebBrowserDocumentCompletedEventArgs e)
        {
            if (wbAegis.DocumentText.Contains("sn"))
            {
                wbAegis.DocumentCompleted -= new WebBrowserDocumentCompletedEventHandler(wbAegis_DocumentCompleted);
                // Root URL on the same host and port, which drops the login query from the
                // browser's address.
                string url = "http://" + wbAegis.Url.Host + ":" + wbAegis.Url.Port;
                Uri result;
                if (Uri.TryCreate(url, UriKind.Absolute, out result))
                {
                    wbAegis.Url = result;
                }

                // Makes its own system-data request with the stored password rather than parsing
                // the browser page.
                serialNumber = GetSerialNumber();
                // Any other length raises nothing, including the empty string returned after a
                // failed read.
                if (serialNumber.Length == 9)
                {
                    if (SerialNumberAvailable != null)
                        SerialNumberAvailable(this, new EventArgs());
                }
            }
            else
            {
                wbAegis.DocumentCompleted -= new WebBrowserDocumentCompletedEventHandler(wbAegis_DocumentCompleted);
                // Leaves the worker with no DoWork handler for any later run.
                downloadDataThread.DoWork -= new DoWorkEventHandler(downloadDataThread_DoWork);
                wbAegis.Stop();
                wbAegis.Visible = false;
                // The form is closed before OnConnectionError fires, so subscribers receive a
                // closed form as sender.
                this.Close();
                if (OnConnectionError != null)
                {
                    OnConnectionError(this, new EventArgs());
                }
            }

        }


        /// <summary>
        /// Dispatches on the button's Name, which must match the names set in InitializeComponent;
        /// an unknown name does nothing.
        /// </summary>
        private void toolBar1_ButtonClick(object sender, ToolBarButtonClickEventArgs e)
        {
            switch(e.Button.Name)
            {
                case "toolBarButtonDownloadData":
                    if (MessageBox.Show("Downloading historical data may take a few minutes to complete.\r\n\r\nPlease do not interact with the controller during the download process as it may corrupt the historical data being downloaded.\r\n\r\nAre you sure you want to continue?", "Confirm Data Download", MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes)
                    {
                        RunDataDownloadThread();
                    }
                    break;

                case "toolBarButtonDisconnect":
                    if (MessageBox.Show("Are you sure you want to disconnect from this controller?", "Confirm Disconnect", MessageBoxButtons.YesNo) == DialogResult.Yes)
                    {
                        if (OnDisconnect != null)
                        {
                            OnDisconnect(this, new EventArgs());
                        }
                    }
                    break;

                case "toolBarButtonSelectLiveView":
                    string url = String.Empty; ;

                    try
                    {
                        url = aegisUri.AbsoluteUri.ToString().Replace(aegisUri.PathAndQuery, @"/");
                        http = new Http();
                        url += @"taco.cgi?F0=AH&F4=1";
                        // The response is discarded and the browser page is reloaded; any failure
                        // is only written to the console.
                        http.UrlRequest(url);
                        wbAegis.Refresh();
                        
                    }
                    catch
                    {
                        Console.WriteLine("Failed on Url Request: {0}", url);
                    }
                    break;
            }
        }

        /// <summary>
        /// Location "0" is the system block; a single request is made, and the status text is
        /// cleared afterwards.
        /// </summary>
        private StringBuilder DownloadSystemData()
        {
            StringBuilder downloadedData = new StringBuilder();
            downloadedData.Append(DownloadHistoricalData("0"));
            WriteToStatusStrip("");
            return downloadedData;
        }

        /// <summary>
        /// Makes 26 requests, one per letter from A to Z, concatenated in order, each block ending
        /// in ENDOFFILE.
        /// </summary>
        private StringBuilder DownloadInputHistoricalData()
        {
            StringBuilder downloadedData = new StringBuilder();
            for (char c = Char.Parse("A"); c <= Char.Parse("Z"); c++)
            {
                downloadedData.Append(DownloadHistoricalData(c.ToString()).ToString());
            }
            return downloadedData;
        }

        /// <summary>
        /// Makes nine requests for locations 1 to 9. Callers append this result after the input
        /// blocks.
        /// </summary>
        private StringBuilder DownloadOutputHistoricalData()
        {
            StringBuilder downLd = new StringBuilder();
            for (int i = 1; i <= 9; i++)
            {
                downLd.Append(DownloadHistoricalData(i.ToString()).ToString());
            }
            return downLd;
        }

        delegate void WriteToStatusStripCallback(string statusMessage);

        /// <summary>
        /// Called from the worker thread. Invoke re-enters this method on the UI thread and blocks
        /// the caller until the label is set.
        /// </summary>
        private void WriteToStatusStrip(string statusMessage)
        {
            if (this.statusStrip1.InvokeRequired)
            {
                WriteToStatusStripCallback d = new WriteToStatusStripCallback(WriteToStatusStrip);
                this.Invoke(d, new object[] { statusMessage });
            }
            else
            {
                this.toolStripStatusLabel1.Text = statusMessage;
            }
        }

        /// <summary>
        /// Makes one blocking request per I/O location with a fixed F4=600 value. The returned text
        /// gets an ENDOFFILE marker so the blocks can be split later. A failure is rethrown as a
        /// plain Exception carrying the attempted URL and the original message, which aborts the
        /// whole download.
        /// </summary>
        private StringBuilder DownloadHistoricalData(string ioLocation)
        {
            WriteToStatusStrip("Downloading data for I/O location " + ioLocation);
            StringBuilder historicalData = new StringBuilder();
            string url = string.Empty;
            try
            {
                string controllerIp = aegisUri.AbsoluteUri.ToString().Replace(aegisUri.PathAndQuery, @"/");
                // Each request gets a new Http instance, which replaces the field.
                http = new Http();
                url = controllerIp + @"taco.cgi?F0=CL&F1=" + password + @"&F2=" + ioLocation.ToUpper() + @"&F4=600";
                historicalData = http.UrlRequest(url);
            }
            catch (Exception exc)
            {
                throw new Exception ("Error downloading data.\r\nTried to execute: " + url + "\r\nException message:" + exc.Message);
            }
            finally
            {
                // Runs even when a request fails, before the wrapped exception leaves, but in that
                // case the builder is never returned.
                historicalData.Append(@"ENDOFFILE");
            }

            return historicalData;
        }

        

        private void RunDataDownloadThread()
        {
            // A download already running goes on; the worker takes one at a time.
            if (downloadDataThread.IsBusy)
                return;
            // The designer leaves the marquee at speed 0; setting a speed here is what makes it
            // animate while the worker runs.
            tspbDataDownloading.Style = ProgressBarStyle.Marquee;
            tspbDataDownloading.MarqueeAnimationSpeed = 100;
            downloadDataThread.RunWorkerAsync();
        }

        delegate void StopProgressBarCallback();

        /// <summary>
        /// Resets the bar to an empty Blocks style, marshalling to the UI thread the same way
        /// WriteToStatusStrip does.
        /// </summary>
        private void StopProgressBar()
        {
            if (this.statusStrip1.InvokeRequired)
            {
                StopProgressBarCallback d = new StopProgressBarCallback(StopProgressBar);
                this.Invoke(d);
            }
            else
            {
                tspbDataDownloading.Style = ProgressBarStyle.Blocks;
                tspbDataDownloading.Value = 0;
            }
        }

        /// <summary>
        /// Runs on a worker thread. System data is kept apart from the combined input and output
        /// blocks because the parser takes them as separate arguments. Download errors reach the
        /// outer catch, while import errors are handled by the inner one, which saves the parsed
        /// data. The progress bar is stopped in every case.
        /// </summary>
        private void downloadDataThread_DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                StringBuilder inputData = new StringBuilder();
                StringBuilder systemData = new StringBuilder();
                systemData.Append(DownloadSystemData().ToString());

                inputData.Append(DownloadInputHistoricalData().ToString());
                inputData.Append(DownloadOutputHistoricalData().ToString());
                WriteToStatusStrip("");

                HistoricalDataSchema newHistoricalData =
                    HistoricalDataParser.ConvertAegisDataToMultiflexData(inputData.ToString(), systemData.ToString());
                try
                {
                    MultiflexHistoricalDataProcessor hdc = new MultiflexHistoricalDataProcessor();
                    hdc.ProcessMultiflexHistoryFile(newHistoricalData, true);
                }
                catch (Exception exception)
                {
                    // The path is relative, so the file lands in the process's current directory,
                    // and each failure overwrites it.
                    System.IO.StreamWriter sw = new System.IO.StreamWriter(@"Data Import Error.txt");
                    sw.WriteLine(newHistoricalData.GetXml());
                    sw.Close();
                    MessageBox.Show("An unknown error occurred while importing data into the Seldatix Database.\r\nFor troubleshooting purposes, a copy of the historical data file (titled Data Import Error.txt) has been saved to your Seldatix directory." + exception.ToString(), "Data Import Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
            catch (Exception exception)
            {
                MessageBox.Show("An unknown error occurred while downloading historical data.\r\n" + exception.ToString(), "Data Download Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            finally
            {
                StopProgressBar();
            }
        }



        /// <summary>
        /// Reads the first ENDOFFILE-delimited system block as a DataSet and returns the 'sn' value
        /// from table 'd'; with several rows, the last one wins. It returns an empty string when
        /// the table or column is absent, or after showing any error.
        /// </summary>
        private string GetSerialNumber()
        {
            string serialNumber = string.Empty;
            try
            {
                System.Text.StringBuilder downloadedData = DownloadSystemData();

                // Example: "<d>…</d>ENDOFFILE" splits into "<d>…</d>" and an empty trailing part,
                // and only the first part is read.
                string[] tables = Regex.Split(downloadedData.ToString(), @"ENDOFFILE");
                if (tables.Length > 0)
                {
                    // Read the torlelioData string.  This string contains a schema and a collection of
                    // tables that may be dependant on the schema.
                    DataSet ds = new DataSet();
                    ds.ReadXml(new StringReader(tables[0]));
                    foreach (DataTable dt in ds.Tables)
                    {
                        switch (dt.TableName)
                        {
                            case "d":
                                foreach (DataRow dr in dt.Rows)
                                {
                                    foreach (DataColumn dc in dt.Columns)
                                    {
                                        switch(dc.ColumnName)
                                        {
                                            case "sn":
                                                serialNumber = dr["sn"].ToString();
                                                break;
                                        }
                                    }
                                }
                                break;
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                MessageBox.Show("An error occurred trying to retrieve the Serial Number.\r\n" + exc.ToString(), "Error", MessageBoxButtons.OK);
            }
            return serialNumber;
        }

        /// <summary>
        /// Does the same download and conversion as the worker, but synchronously on the caller's
        /// thread, with no import and no catch, so download errors propagate to the caller.
        /// </summary>
        public HistoricalDataSchema GetHistoricalData()
        {
            StringBuilder inputData = new StringBuilder();
            StringBuilder systemData = new StringBuilder();
            systemData.Append(DownloadSystemData().ToString());

            inputData.Append(DownloadInputHistoricalData().ToString());
            inputData.Append(DownloadOutputHistoricalData().ToString());

            HistoricalDataSchema newHistoricalData =
                HistoricalDataParser.ConvertAegisDataToMultiflexData(inputData.ToString(), systemData.ToString());

            return newHistoricalData;
        }

        private void AegisBrowser_FormClosing(object sender, FormClosingEventArgs e)
        {
        }

        private void AegisBrowser_Load(object sender, EventArgs e)
        {

        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout. The Name values given to the three toolbar buttons are the keys
        /// toolBar1_ButtonClick switches on, and the browser starts on the AegisAddress page before
        /// any constructor navigation.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AegisBrowser));
            this.toolBar1 = new System.Windows.Forms.ToolBar();
            this.toolBarButtonDisconnect = new System.Windows.Forms.ToolBarButton();
            this.toolBarButtonDownloadData = new System.Windows.Forms.ToolBarButton();
            this.toolBarButtonSelectLiveView = new System.Windows.Forms.ToolBarButton();
            this.imageList = new System.Windows.Forms.ImageList(this.components);
            this.wbAegis = new System.Windows.Forms.WebBrowser();
            this.statusStrip1 = new System.Windows.Forms.StatusStrip();
            this.tspbDataDownloading = new System.Windows.Forms.ToolStripProgressBar();
            this.toolStripStatusLabel1 = new System.Windows.Forms.ToolStripStatusLabel();
            this.statusStrip1.SuspendLayout();
            this.SuspendLayout();
            // 
            // toolBar1
            // 
            this.toolBar1.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
            this.toolBarButtonDisconnect,
            this.toolBarButtonDownloadData,
            this.toolBarButtonSelectLiveView});
            this.toolBar1.ButtonSize = new System.Drawing.Size(127, 38);
            this.toolBar1.DropDownArrows = true;
            this.toolBar1.ImageList = this.imageList;
            this.toolBar1.Location = new System.Drawing.Point(0, 0);
            this.toolBar1.Name = "toolBar1";
            this.toolBar1.ShowToolTips = true;
            this.toolBar1.Size = new System.Drawing.Size(993, 44);
            this.toolBar1.TabIndex = 4;
            this.toolBar1.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right;
            this.toolBar1.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.toolBar1_ButtonClick);
            // 
            // toolBarButtonDisconnect
            // 
            this.toolBarButtonDisconnect.ImageIndex = 4;
            this.toolBarButtonDisconnect.Name = "toolBarButtonDisconnect";
            this.toolBarButtonDisconnect.Text = "Disconnect";
            this.toolBarButtonDisconnect.ToolTipText = "Disconnect Seldatix from the controller";
            // 
            // toolBarButtonDownloadData
            // 
            this.toolBarButtonDownloadData.ImageIndex = 0;
            this.toolBarButtonDownloadData.Name = "toolBarButtonDownloadData";
            this.toolBarButtonDownloadData.Text = "Download Data";
            this.toolBarButtonDownloadData.ToolTipText = "Downloads historical data from the controller and inserts data into your local database";
            // 
            // toolBarButtonSelectLiveView
            // 
            this.toolBarButtonSelectLiveView.ImageIndex = 3;
            this.toolBarButtonSelectLiveView.Name = "toolBarButtonSelectLiveView";
            this.toolBarButtonSelectLiveView.Text = "Change LiveView";
            this.toolBarButtonSelectLiveView.ToolTipText = "Opens a window to allow you to select a different LiveView";
            // 
            // imageList
            // 
            this.imageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList.ImageStream")));
            this.imageList.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList.Images.SetKeyName(0, "");
            this.imageList.Images.SetKeyName(1, "");
            this.imageList.Images.SetKeyName(2, "");
            this.imageList.Images.SetKeyName(3, "");
            this.imageList.Images.SetKeyName(4, "");
            // 
            // wbAegis
            // 
            this.wbAegis.Dock = System.Windows.Forms.DockStyle.Fill;
            this.wbAegis.Location = new System.Drawing.Point(0, 44);
            this.wbAegis.MinimumSize = new System.Drawing.Size(20, 20);
            this.wbAegis.Name = "wbAegis";
            this.wbAegis.Size = new System.Drawing.Size(993, 760);
            this.wbAegis.TabIndex = 5;
            this.wbAegis.Url = new System.Uri("http://" + System.Configuration.ConfigurationManager.AppSettings["AegisAddress"], System.UriKind.Absolute);
            // 
            // statusStrip1
            // 
            this.statusStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tspbDataDownloading,
            this.toolStripStatusLabel1});
            this.statusStrip1.Location = new System.Drawing.Point(0, 782);
            this.statusStrip1.Name = "statusStrip1";
            this.statusStrip1.Size = new System.Drawing.Size(993, 22);
            this.statusStrip1.TabIndex = 6;
            this.statusStrip1.Text = "statusStrip1";
            // 
            // tspbDataDownloading
            // 
            this.tspbDataDownloading.MarqueeAnimationSpeed = 0;
            this.tspbDataDownloading.Name = "tspbDataDownloading";
            this.tspbDataDownloading.Size = new System.Drawing.Size(200, 16);
            this.tspbDataDownloading.Style = System.Windows.Forms.ProgressBarStyle.Marquee;
            // 
            // toolStripStatusLabel1
            // 
            this.toolStripStatusLabel1.Name = "toolStripStatusLabel1";
            this.toolStripStatusLabel1.Size = new System.Drawing.Size(0, 17);
            // 
            // AegisBrowser
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(993, 804);
            this.Controls.Add(this.statusStrip1);
            this.Controls.Add(this.wbAegis);
            this.Controls.Add(this.toolBar1);
            this.Name = "AegisBrowser";
            this.ShowIcon = false;
            this.Text = "Aegis";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.AegisBrowser_FormClosing);
            this.Load += new System.EventHandler(this.AegisBrowser_Load);
            this.statusStrip1.ResumeLayout(false);
            this.statusStrip1.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

    }
}
