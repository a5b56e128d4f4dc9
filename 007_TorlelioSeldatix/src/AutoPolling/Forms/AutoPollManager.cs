/*
 * Shows and controls a scheduled polling engine (the AutoPoll object). It lists that engine's
 * schedules by recurrence, its run queue, the latest result per schedule and the alarms those
 * results carried. Manager is a single window reached through Instance. Its constructor subscribes
 * to the engine's events and fills every list from the engine's collections. Execution events
 * reach the UI through Control.Invoke and the delegates declared at the end of the file, which
 * update the queue row, the status bar, results and alarms. Menu, toolbar and tray commands either
 * change the shared Schedule objects directly (Active, NextRunTime) or call into the engine, then
 * redraw the affected rows. SetParentForm must link the main window before the form is closed,
 * because OnClosing writes to it.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Threading;

using Torlelio.Seldatix.Forms;
using Torlelio.Seldatix.AutoPolling.Schedules;

namespace Torlelio.Seldatix.AutoPolling.Forms
{
    using Schedule = Torlelio.Seldatix.AutoPolling.Schedules.Schedule;
    /// <summary>
    /// Every list row keeps its source object in ListViewItem.Tag: a Schedule in the schedule and
    /// queue lists, and a Result in the results and alarms lists. Rows are matched to engine
    /// objects by AutoPollID, not by reference. A schedule that is rebuilt by the engine therefore
    /// still replaces its old row instead of adding a second one.
    /// </summary>
    public class Manager : System.Windows.Forms.Form
    {
        #region Constructor && Singleton code
        /// <summary>
        /// Lock object for Instance, so that two threads asking at once cannot each build a
        /// separate Manager.
        /// </summary>
        private static readonly object padlock = new object();
        /// <summary>
        /// The one live window. Closing a shown form disposes it, so this reference can point at a
        /// disposed form until Instance next replaces it.
        /// </summary>
        static Manager instance = null;
        /// <summary>
        /// Each Manager creates its own engine. When the form is disposed and Instance builds a new
        /// one, it starts with a fresh AutoPoll, and the old engine's queue and results do not
        /// carry over.
        /// </summary>
        AutoPoll autoPoll = new AutoPoll();
        
        /// <summary>
        /// The constructor is private so that only Instance can create the form.
        /// InitializeComponent has to run first, because the event handlers and SyncWithMasterLists
        /// write into the list views it creates. The lists are filled before the window is ever
        /// shown.
        /// </summary>
        private Manager()
        {
            InitializeComponent();
            autoPoll.RefreshOccurred += new Torlelio.Seldatix.AutoPolling.AutoPoll.RefreshOccurredHandler(autoPoll_RefreshOccurred);
            autoPoll.Started += new Torlelio.Seldatix.AutoPolling.AutoPoll.StartedEventHandler(autoPoll_Started);
            autoPoll.Stopped += new Torlelio.Seldatix.AutoPolling.AutoPoll.StoppedEventHandler(autoPoll_Stopped);
            autoPoll.ScheduleExecuted += new Torlelio.Seldatix.AutoPolling.AutoPoll.ScheduleExecutedEventHandler(autoPoll_ScheduleExecuted);
            autoPoll.ScheduleExecuting += new Torlelio.Seldatix.AutoPolling.AutoPoll.ScheduleExecutingEventHandler(autoPoll_ScheduleExecuting);
            SyncWithMasterLists();
        }

        /// <summary>
        /// A new form is built when none exists and also when the old one was disposed. After the
        /// user confirms Exit, the next access therefore gets a new window with a new engine rather
        /// than a dead form.
        /// </summary>
        public static Manager Instance
        {
            get
            {
                lock (padlock)
                {
                    if (instance == null || instance.IsDisposed)
                    {
                        instance = new Manager();
                    }
                    return instance;
                }
            }
        }
        /// <summary>
        /// Records only the last Start or Stop made through this form. The menus and status bar
        /// follow the engine's Started and Stopped events instead, so the two can differ if the
        /// engine is started or stopped elsewhere.
        /// </summary>
        public bool IsStarted { get; private set; }
        #endregion

        #region FormDesigner Mumbo Jumbo
        private System.Windows.Forms.MenuItem menuItem9;
        private System.Windows.Forms.NotifyIcon notifyIcon1;
        private System.Windows.Forms.MenuItem menuItem21;
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.MenuItem menuItemAutoPoll;
        private System.Windows.Forms.MenuItem menuItem1;
        private System.Windows.Forms.MenuItem menuItemMainStart;
        private System.Windows.Forms.MenuItem menuItemMainStop;
        private System.Windows.Forms.MenuItem menuItemMainExit;
        private System.Windows.Forms.MenuItem menuItemMainQueue;
        private System.Windows.Forms.MenuItem menuItemMainHistory;
        private System.Windows.Forms.MenuItem menuItemMainAlarms;
        private System.Windows.Forms.MenuItem menuItemMinimize;
        private System.Windows.Forms.MenuItem menuItemQueue;
        private System.Windows.Forms.MenuItem menuItemAlarms;
        private System.Windows.Forms.MenuItem menuItemHistory;
        private System.Windows.Forms.MenuItem menuItemStart;
        private System.Windows.Forms.MenuItem menuItemStop;
        private System.Windows.Forms.MenuItem menuItemExit;
        private System.Windows.Forms.MenuItem menuItem2;
        private System.Windows.Forms.TabControl tabControlAutoPoll;
        private System.Windows.Forms.TabPage tabPageQueue;
        private System.Windows.Forms.TabPage tabPageAlarms;
        private System.Windows.Forms.TabPage tabPageSchedules;
        private System.Windows.Forms.TabControl tabControlSchedules;
        private System.Windows.Forms.ListView listViewDaily;
        private System.Windows.Forms.ColumnHeader columnHeaderSystem;
        private System.Windows.Forms.ColumnHeader columnHeaderController;
        private System.Windows.Forms.ColumnHeader columnHeaderLastRuntime;
        private System.Windows.Forms.ColumnHeader columnHeaderNextRuntime;
        private System.Windows.Forms.ColumnHeader columnHeaderRecurrence;
        private System.Windows.Forms.ListView listViewQueue;
        private System.Windows.Forms.ColumnHeader columnHeaderQueueController;
        private System.Windows.Forms.ContextMenu contextMenuQueue;
        private System.Windows.Forms.MenuItem menuItemQueueViewInfo;
        private System.Windows.Forms.MenuItem menuItemQueueDisable;
        private System.Windows.Forms.MenuItem menuItemQueueEnable;
        private System.Windows.Forms.TabPage tabPageDaily;
        private System.Windows.Forms.TabPage tabPageWeekly;
        private System.Windows.Forms.TabPage tabPageMonthly;
        private System.Windows.Forms.MenuItem menuItemQueueRemove;
        private System.Windows.Forms.MenuItem menuItem4;
        private System.Windows.Forms.StatusBar statusBar1;
        private System.Windows.Forms.StatusBarPanel statusBarPanelStarted;
        private System.Windows.Forms.StatusBarPanel statusBarPanelExecute;
        private System.Windows.Forms.MenuItem menuItemMainView;
        private System.Windows.Forms.MenuItem menuItemMainSchedules;
        private System.Windows.Forms.MenuItem menuItemSchedDaily;
        private System.Windows.Forms.MenuItem menuItemSchedWeekly;
        private System.Windows.Forms.MenuItem menuItemSchedMonthly;
        private System.Windows.Forms.MenuItem menuItemSchedules;
        private System.Windows.Forms.MenuItem menuItemDaily;
        private System.Windows.Forms.MenuItem menuItemWeekly;
        private System.Windows.Forms.MenuItem menuItemMonthly;
        private System.Windows.Forms.ContextMenu contextMenuNotifyIcon;
        private System.Windows.Forms.ContextMenu contextMenuSchedules;
        private System.Windows.Forms.MenuItem menuItemSchedAddToQueue;
        private System.Windows.Forms.TabPage tabPageResults;
        private System.Windows.Forms.ListView listViewResults;
        private System.Windows.Forms.ColumnHeader columnHeaderResultsSystem;
        private System.Windows.Forms.ColumnHeader columnHeaderResultsController;
        private System.Windows.Forms.ColumnHeader columnHeaderResultsDate;
        private System.Windows.Forms.ColumnHeader columnHeaderResultsData;
        private System.Windows.Forms.ColumnHeader columnHeaderResultsAlarms;
        private System.Windows.Forms.StatusBarPanel statusBarPanelClock;
        private System.Windows.Forms.Timer timerClockDisplay;
        private System.Windows.Forms.ColumnHeader columnHeaderResultsConnect;
        private System.Windows.Forms.ColumnHeader columnHeaderResultsLogon;
        private System.Windows.Forms.ContextMenu contextMenuResults;
        private System.Windows.Forms.MenuItem menuItem3;
        private System.Windows.Forms.MenuItem menuItemSchedProperties;
        private System.Windows.Forms.MenuItem menuItemSchedEnable;
        private System.Windows.Forms.MenuItem menuItemSchedDisable;
        private System.Windows.Forms.MenuItem menuItem8;
        private System.Windows.Forms.MenuItem menuItem10;
        private System.Windows.Forms.ColumnHeader columnHeaderDue;
        private System.Windows.Forms.Timer timerDueIn;
        private System.Windows.Forms.ColumnHeader columnHeaderQueueSystem;
        private System.Windows.Forms.ListView listViewAlarms;
        private System.Windows.Forms.ColumnHeader columnHeaderAlarmsSystem;
        private System.Windows.Forms.ColumnHeader columnHeaderAlarmsController;
        private System.Windows.Forms.ColumnHeader columnHeaderAlarmsIO;
        private System.Windows.Forms.ColumnHeader columnHeaderAlarmsActivity;
        private System.Windows.Forms.ColumnHeader columnHeaderAlarmsDate;
        private System.Windows.Forms.ContextMenu contextMenuAlarms;
        private System.Windows.Forms.MenuItem menuItemAlarmsRemoveAll;
        private System.Windows.Forms.MenuItem menuItemAlarmsRemoveSelected;
        private System.Windows.Forms.MainMenu mainMenuAutoPoll;
        private System.Windows.Forms.ListView listViewWeekly;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.ColumnHeader columnHeader4;
        private System.Windows.Forms.ColumnHeader columnHeader5;
        private System.Windows.Forms.ListView listViewMonthly;
        private System.Windows.Forms.ColumnHeader columnHeader6;
        private System.Windows.Forms.ColumnHeader columnHeader7;
        private System.Windows.Forms.ColumnHeader columnHeader8;
        private System.Windows.Forms.ColumnHeader columnHeader9;
        private System.Windows.Forms.ColumnHeader columnHeader10;
        private System.Windows.Forms.MenuItem menuItemRunNow;
        private System.Windows.Forms.ImageList imageList16x16;
        private System.Windows.Forms.MenuItem menuItemResultsAddToQueue;
        private System.Windows.Forms.MenuItem menuItem5;
        private System.Windows.Forms.MenuItem menuItemResultsEnable;
        private System.Windows.Forms.MenuItem menuItemResultsDisable;
        private System.Windows.Forms.MenuItem menuItem6;
        private System.Windows.Forms.MenuItem menuItemResultsProperties;
        private System.Windows.Forms.MenuItem menuItem7;
        private System.Windows.Forms.ColumnHeader columnHeaderResultsEmailOut;
        private System.Windows.Forms.MenuItem menuItem11;
        private System.Windows.Forms.MenuItem menuItemOpenSeldatix;
        private System.Windows.Forms.ToolBar toolBar1;
        private System.Windows.Forms.ImageList imageList32x32;
        private System.Windows.Forms.ToolBarButton toolBarButtonStart;
        private System.Windows.Forms.ToolBarButton toolBarButtonStop;
        private System.Windows.Forms.ToolBarButton toolBarButtonMinimize;
		private System.Windows.Forms.ToolBarButton toolBarButtonOpenSeldatix;
        private System.Windows.Forms.TabPage tabPageMinutely;
        private System.Windows.Forms.ListView listViewMinutely;
        private System.Windows.Forms.ColumnHeader columnHeader11;
        private System.Windows.Forms.ColumnHeader columnHeader12;
        private System.Windows.Forms.ColumnHeader columnHeader13;
        private System.Windows.Forms.ColumnHeader columnHeader14;
        private System.Windows.Forms.ColumnHeader columnHeader15;
        private System.Windows.Forms.ToolBarButton toolBarButtonHideSeldatix;
        private System.Windows.Forms.MenuItem menuItemSchedMinutely;
        private System.Windows.Forms.MenuItem menuItemMinutely;
        private System.Windows.Forms.ColumnHeader columnHeaderType;
        private System.Windows.Forms.TabPage tabPageHourly;
        private System.Windows.Forms.ListView listViewHourly;
        private System.Windows.Forms.ColumnHeader columnHeader16;
        private System.Windows.Forms.ColumnHeader columnHeader17;
        private System.Windows.Forms.ColumnHeader columnHeader18;
        private System.Windows.Forms.ColumnHeader columnHeader19;
        private System.Windows.Forms.ColumnHeader columnHeader20;
        private System.Windows.Forms.MenuItem menuItemSchedHourly;
        private System.Windows.Forms.MenuItem menuItemHourly;
        /// <summary>
        /// The main application window. It stays null until SetParentForm is called, and its
        /// AutoPollIsRunning flag is set in SetParentForm and OnClosing.
        /// </summary>
        private SeldatixForm seldatixForm;
        #endregion

        #region Form Methods
        /// <summary>
        /// The components container owns the main menu, the tray icon, both timers and both image
        /// lists. Disposing it stops the timers and removes the tray icon together with the form.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the whole form. The four main tabs are added in the order Queue, Results, Alarms,
        /// Schedules, and the schedule sub-tabs in the order Hourly, Daily, Weekly, Monthly,
        /// Minutely. These positions are the indexes that SelectTabHelper and
        /// SelectScheduleTabHelper hold. The results list has eight columns and the alarms list
        /// five, and AddResult and AddAlarms fill sub-items in exactly that order. Both Stop menu
        /// items start disabled. timerDueIn is enabled here at 60 seconds, while the 1-second clock
        /// timer waits for Manager_Load.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Manager));
            this.mainMenuAutoPoll = new System.Windows.Forms.MainMenu(this.components);
            this.menuItemAutoPoll = new System.Windows.Forms.MenuItem();
            this.menuItemMainStart = new System.Windows.Forms.MenuItem();
            this.menuItemMainStop = new System.Windows.Forms.MenuItem();
            this.menuItem9 = new System.Windows.Forms.MenuItem();
            this.menuItemMainExit = new System.Windows.Forms.MenuItem();
            this.menuItemMainView = new System.Windows.Forms.MenuItem();
            this.menuItemMainQueue = new System.Windows.Forms.MenuItem();
            this.menuItemMainHistory = new System.Windows.Forms.MenuItem();
            this.menuItemMainAlarms = new System.Windows.Forms.MenuItem();
            this.menuItemMainSchedules = new System.Windows.Forms.MenuItem();
            this.menuItemSchedDaily = new System.Windows.Forms.MenuItem();
            this.menuItemSchedWeekly = new System.Windows.Forms.MenuItem();
            this.menuItemSchedMonthly = new System.Windows.Forms.MenuItem();
            this.menuItemSchedMinutely = new System.Windows.Forms.MenuItem();
            this.menuItem1 = new System.Windows.Forms.MenuItem();
            this.menuItemMinimize = new System.Windows.Forms.MenuItem();
            this.menuItem11 = new System.Windows.Forms.MenuItem();
            this.menuItemOpenSeldatix = new System.Windows.Forms.MenuItem();
            this.tabControlAutoPoll = new System.Windows.Forms.TabControl();
            this.tabPageQueue = new System.Windows.Forms.TabPage();
            this.listViewQueue = new System.Windows.Forms.ListView();
            this.columnHeaderQueueSystem = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderQueueController = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderDue = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderType = new System.Windows.Forms.ColumnHeader();
            this.contextMenuQueue = new System.Windows.Forms.ContextMenu();
            this.menuItemRunNow = new System.Windows.Forms.MenuItem();
            this.menuItem7 = new System.Windows.Forms.MenuItem();
            this.menuItemQueueEnable = new System.Windows.Forms.MenuItem();
            this.menuItemQueueDisable = new System.Windows.Forms.MenuItem();
            this.menuItem4 = new System.Windows.Forms.MenuItem();
            this.menuItemQueueRemove = new System.Windows.Forms.MenuItem();
            this.menuItem3 = new System.Windows.Forms.MenuItem();
            this.menuItemQueueViewInfo = new System.Windows.Forms.MenuItem();
            this.tabPageResults = new System.Windows.Forms.TabPage();
            this.listViewResults = new System.Windows.Forms.ListView();
            this.columnHeaderResultsSystem = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderResultsController = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderResultsConnect = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderResultsLogon = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderResultsAlarms = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderResultsData = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderResultsEmailOut = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderResultsDate = new System.Windows.Forms.ColumnHeader();
            this.contextMenuResults = new System.Windows.Forms.ContextMenu();
            this.menuItemResultsAddToQueue = new System.Windows.Forms.MenuItem();
            this.menuItem5 = new System.Windows.Forms.MenuItem();
            this.menuItemResultsEnable = new System.Windows.Forms.MenuItem();
            this.menuItemResultsDisable = new System.Windows.Forms.MenuItem();
            this.menuItem6 = new System.Windows.Forms.MenuItem();
            this.menuItemResultsProperties = new System.Windows.Forms.MenuItem();
            this.tabPageAlarms = new System.Windows.Forms.TabPage();
            this.listViewAlarms = new System.Windows.Forms.ListView();
            this.columnHeaderAlarmsSystem = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderAlarmsController = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderAlarmsIO = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderAlarmsActivity = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderAlarmsDate = new System.Windows.Forms.ColumnHeader();
            this.contextMenuAlarms = new System.Windows.Forms.ContextMenu();
            this.menuItemAlarmsRemoveSelected = new System.Windows.Forms.MenuItem();
            this.menuItemAlarmsRemoveAll = new System.Windows.Forms.MenuItem();
            this.tabPageSchedules = new System.Windows.Forms.TabPage();
            this.tabControlSchedules = new System.Windows.Forms.TabControl();
            this.tabPageHourly = new System.Windows.Forms.TabPage();
            this.listViewHourly = new System.Windows.Forms.ListView();
            this.columnHeader16 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader17 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader18 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader19 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader20 = new System.Windows.Forms.ColumnHeader();
            this.contextMenuSchedules = new System.Windows.Forms.ContextMenu();
            this.menuItemSchedAddToQueue = new System.Windows.Forms.MenuItem();
            this.menuItem8 = new System.Windows.Forms.MenuItem();
            this.menuItemSchedEnable = new System.Windows.Forms.MenuItem();
            this.menuItemSchedDisable = new System.Windows.Forms.MenuItem();
            this.menuItem10 = new System.Windows.Forms.MenuItem();
            this.menuItemSchedProperties = new System.Windows.Forms.MenuItem();
            this.tabPageDaily = new System.Windows.Forms.TabPage();
            this.listViewDaily = new System.Windows.Forms.ListView();
            this.columnHeaderSystem = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderController = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderLastRuntime = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderNextRuntime = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderRecurrence = new System.Windows.Forms.ColumnHeader();
            this.tabPageWeekly = new System.Windows.Forms.TabPage();
            this.listViewWeekly = new System.Windows.Forms.ListView();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader5 = new System.Windows.Forms.ColumnHeader();
            this.tabPageMonthly = new System.Windows.Forms.TabPage();
            this.listViewMonthly = new System.Windows.Forms.ListView();
            this.columnHeader6 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader7 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader8 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader9 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader10 = new System.Windows.Forms.ColumnHeader();
            this.tabPageMinutely = new System.Windows.Forms.TabPage();
            this.listViewMinutely = new System.Windows.Forms.ListView();
            this.columnHeader11 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader12 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader13 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader14 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader15 = new System.Windows.Forms.ColumnHeader();
            this.contextMenuNotifyIcon = new System.Windows.Forms.ContextMenu();
            this.menuItemQueue = new System.Windows.Forms.MenuItem();
            this.menuItemAlarms = new System.Windows.Forms.MenuItem();
            this.menuItemHistory = new System.Windows.Forms.MenuItem();
            this.menuItemSchedules = new System.Windows.Forms.MenuItem();
            this.menuItemDaily = new System.Windows.Forms.MenuItem();
            this.menuItemWeekly = new System.Windows.Forms.MenuItem();
            this.menuItemMonthly = new System.Windows.Forms.MenuItem();
            this.menuItemMinutely = new System.Windows.Forms.MenuItem();
            this.menuItem21 = new System.Windows.Forms.MenuItem();
            this.menuItemStart = new System.Windows.Forms.MenuItem();
            this.menuItemStop = new System.Windows.Forms.MenuItem();
            this.menuItem2 = new System.Windows.Forms.MenuItem();
            this.menuItemExit = new System.Windows.Forms.MenuItem();
            this.notifyIcon1 = new System.Windows.Forms.NotifyIcon(this.components);
            this.statusBar1 = new System.Windows.Forms.StatusBar();
            this.statusBarPanelClock = new System.Windows.Forms.StatusBarPanel();
            this.statusBarPanelStarted = new System.Windows.Forms.StatusBarPanel();
            this.statusBarPanelExecute = new System.Windows.Forms.StatusBarPanel();
            this.timerClockDisplay = new System.Windows.Forms.Timer(this.components);
            this.timerDueIn = new System.Windows.Forms.Timer(this.components);
            this.imageList16x16 = new System.Windows.Forms.ImageList(this.components);
            this.toolBar1 = new System.Windows.Forms.ToolBar();
            this.toolBarButtonStart = new System.Windows.Forms.ToolBarButton();
            this.toolBarButtonStop = new System.Windows.Forms.ToolBarButton();
            this.toolBarButtonMinimize = new System.Windows.Forms.ToolBarButton();
            this.toolBarButtonOpenSeldatix = new System.Windows.Forms.ToolBarButton();
            this.toolBarButtonHideSeldatix = new System.Windows.Forms.ToolBarButton();
            this.imageList32x32 = new System.Windows.Forms.ImageList(this.components);
            this.menuItemSchedHourly = new System.Windows.Forms.MenuItem();
            this.menuItemHourly = new System.Windows.Forms.MenuItem();
            this.tabControlAutoPoll.SuspendLayout();
            this.tabPageQueue.SuspendLayout();
            this.tabPageResults.SuspendLayout();
            this.tabPageAlarms.SuspendLayout();
            this.tabPageSchedules.SuspendLayout();
            this.tabControlSchedules.SuspendLayout();
            this.tabPageHourly.SuspendLayout();
            this.tabPageDaily.SuspendLayout();
            this.tabPageWeekly.SuspendLayout();
            this.tabPageMonthly.SuspendLayout();
            this.tabPageMinutely.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.statusBarPanelClock)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.statusBarPanelStarted)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.statusBarPanelExecute)).BeginInit();
            this.SuspendLayout();
            // 
            // mainMenuAutoPoll
            // 
            this.mainMenuAutoPoll.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemAutoPoll,
            this.menuItemMainView});
            // 
            // menuItemAutoPoll
            // 
            this.menuItemAutoPoll.Index = 0;
            this.menuItemAutoPoll.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemMainStart,
            this.menuItemMainStop,
            this.menuItem9,
            this.menuItemMainExit});
            this.menuItemAutoPoll.Text = "AutoPoll";
            // 
            // menuItemMainStart
            // 
            this.menuItemMainStart.Index = 0;
            this.menuItemMainStart.Shortcut = System.Windows.Forms.Shortcut.F5;
            this.menuItemMainStart.Text = "&Start";
            this.menuItemMainStart.Click += new System.EventHandler(this.menuItemMainStart_Click);
            // 
            // menuItemMainStop
            // 
            this.menuItemMainStop.Enabled = false;
            this.menuItemMainStop.Index = 1;
            this.menuItemMainStop.Shortcut = System.Windows.Forms.Shortcut.ShiftF5;
            this.menuItemMainStop.Text = "S&top";
            this.menuItemMainStop.Click += new System.EventHandler(this.menuItemMainStop_Click);
            // 
            // menuItem9
            // 
            this.menuItem9.Index = 2;
            this.menuItem9.Text = "-";
            // 
            // menuItemMainExit
            // 
            this.menuItemMainExit.Index = 3;
            this.menuItemMainExit.Text = "E&xit";
            this.menuItemMainExit.Click += new System.EventHandler(this.menuItemMainExit_Click);
            // 
            // menuItemMainView
            // 
            this.menuItemMainView.Index = 1;
            this.menuItemMainView.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemMainQueue,
            this.menuItemMainHistory,
            this.menuItemMainAlarms,
            this.menuItemMainSchedules,
            this.menuItem1,
            this.menuItemMinimize,
            this.menuItem11,
            this.menuItemOpenSeldatix});
            this.menuItemMainView.Text = "&View";
            // 
            // menuItemMainQueue
            // 
            this.menuItemMainQueue.Index = 0;
            this.menuItemMainQueue.Text = "&Queue";
            this.menuItemMainQueue.Click += new System.EventHandler(this.SelectTab);
            // 
            // menuItemMainHistory
            // 
            this.menuItemMainHistory.Index = 1;
            this.menuItemMainHistory.Text = "&Results";
            this.menuItemMainHistory.Click += new System.EventHandler(this.SelectTab);
            // 
            // menuItemMainAlarms
            // 
            this.menuItemMainAlarms.Index = 2;
            this.menuItemMainAlarms.Text = "&Alarms";
            this.menuItemMainAlarms.Click += new System.EventHandler(this.SelectTab);
            // 
            // menuItemMainSchedules
            // 
            this.menuItemMainSchedules.Index = 3;
            this.menuItemMainSchedules.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemSchedDaily,
            this.menuItemSchedWeekly,
            this.menuItemSchedMonthly,
            this.menuItemSchedMinutely,
            this.menuItemSchedHourly});
            this.menuItemMainSchedules.Text = "&Schedules";
            this.menuItemMainSchedules.Click += new System.EventHandler(this.SelectTab);
            // 
            // menuItemSchedDaily
            // 
            this.menuItemSchedDaily.Index = 0;
            this.menuItemSchedDaily.Text = "&Daily Data";
            this.menuItemSchedDaily.Click += new System.EventHandler(this.SelectTab);
            // 
            // menuItemSchedWeekly
            // 
            this.menuItemSchedWeekly.Index = 1;
            this.menuItemSchedWeekly.Text = "&Weekly Data";
            this.menuItemSchedWeekly.Click += new System.EventHandler(this.SelectTab);
            // 
            // menuItemSchedMonthly
            // 
            this.menuItemSchedMonthly.Index = 2;
            this.menuItemSchedMonthly.Text = "&Monthly Data";
            this.menuItemSchedMonthly.Click += new System.EventHandler(this.SelectTab);
            // 
            // menuItemSchedMinutely
            // 
            this.menuItemSchedMinutely.Index = 3;
            this.menuItemSchedMinutely.Text = "Minutely &Alarms";
            this.menuItemSchedMinutely.Click += new System.EventHandler(this.SelectTab);
            // 
            // menuItem1
            // 
            this.menuItem1.Index = 4;
            this.menuItem1.Text = "-";
            // 
            // menuItemMinimize
            // 
            this.menuItemMinimize.Index = 5;
            this.menuItemMinimize.Text = "&Minimize to System Tray";
            this.menuItemMinimize.Click += new System.EventHandler(this.menuItemMinimize_Click);
            // 
            // menuItem11
            // 
            this.menuItem11.Index = 6;
            this.menuItem11.Text = "-";
            // 
            // menuItemOpenSeldatix
            // 
            this.menuItemOpenSeldatix.Index = 7;
            this.menuItemOpenSeldatix.Text = "Open Seldatix";
            this.menuItemOpenSeldatix.Click += new System.EventHandler(this.menuItemOpenSeldatix_Click);
            // 
            // tabControlAutoPoll
            // 
            this.tabControlAutoPoll.Controls.Add(this.tabPageQueue);
            this.tabControlAutoPoll.Controls.Add(this.tabPageResults);
            this.tabControlAutoPoll.Controls.Add(this.tabPageAlarms);
            this.tabControlAutoPoll.Controls.Add(this.tabPageSchedules);
            this.tabControlAutoPoll.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControlAutoPoll.Location = new System.Drawing.Point(0, 46);
            this.tabControlAutoPoll.Name = "tabControlAutoPoll";
            this.tabControlAutoPoll.Padding = new System.Drawing.Point(35, 3);
            this.tabControlAutoPoll.SelectedIndex = 0;
            this.tabControlAutoPoll.Size = new System.Drawing.Size(839, 367);
            this.tabControlAutoPoll.TabIndex = 0;
            // 
            // tabPageQueue
            // 
            this.tabPageQueue.BackColor = System.Drawing.Color.Transparent;
            this.tabPageQueue.Controls.Add(this.listViewQueue);
            this.tabPageQueue.Location = new System.Drawing.Point(4, 22);
            this.tabPageQueue.Name = "tabPageQueue";
            this.tabPageQueue.Size = new System.Drawing.Size(831, 341);
            this.tabPageQueue.TabIndex = 0;
            this.tabPageQueue.Text = "Queue";
            this.tabPageQueue.UseVisualStyleBackColor = true;
            // 
            // listViewQueue
            // 
            this.listViewQueue.AllowColumnReorder = true;
            this.listViewQueue.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeaderQueueSystem,
            this.columnHeaderQueueController,
            this.columnHeaderDue,
            this.columnHeaderType});
            this.listViewQueue.ContextMenu = this.contextMenuQueue;
            this.listViewQueue.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listViewQueue.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.listViewQueue.FullRowSelect = true;
            this.listViewQueue.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.listViewQueue.Location = new System.Drawing.Point(0, 0);
            this.listViewQueue.Name = "listViewQueue";
            this.listViewQueue.Size = new System.Drawing.Size(831, 341);
            this.listViewQueue.TabIndex = 1;
            this.listViewQueue.UseCompatibleStateImageBehavior = false;
            this.listViewQueue.View = System.Windows.Forms.View.Details;
            // 
            // columnHeaderQueueSystem
            // 
            this.columnHeaderQueueSystem.Text = "System";
            this.columnHeaderQueueSystem.Width = 147;
            // 
            // columnHeaderQueueController
            // 
            this.columnHeaderQueueController.Text = "Controller";
            this.columnHeaderQueueController.Width = 171;
            // 
            // columnHeaderDue
            // 
            this.columnHeaderDue.Text = "Due in";
            this.columnHeaderDue.Width = 188;
            // 
            // columnHeaderType
            // 
            this.columnHeaderType.Text = "Schedule Type";
            this.columnHeaderType.Width = 99;
            // 
            // contextMenuQueue
            // 
            this.contextMenuQueue.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemRunNow,
            this.menuItem7,
            this.menuItemQueueEnable,
            this.menuItemQueueDisable,
            this.menuItem4,
            this.menuItemQueueRemove,
            this.menuItem3,
            this.menuItemQueueViewInfo});
            this.contextMenuQueue.Popup += new System.EventHandler(this.contextMenuQueue_Popup);
            // 
            // menuItemRunNow
            // 
            this.menuItemRunNow.Index = 0;
            this.menuItemRunNow.Text = "Run Now";
            this.menuItemRunNow.Click += new System.EventHandler(this.menuItemRunNow_Click);
            // 
            // menuItem7
            // 
            this.menuItem7.Index = 1;
            this.menuItem7.Text = "-";
            // 
            // menuItemQueueEnable
            // 
            this.menuItemQueueEnable.Index = 2;
            this.menuItemQueueEnable.Text = "Enable";
            this.menuItemQueueEnable.Click += new System.EventHandler(this.menuItemQueueEnable_Click);
            // 
            // menuItemQueueDisable
            // 
            this.menuItemQueueDisable.Index = 3;
            this.menuItemQueueDisable.Text = "Disable";
            this.menuItemQueueDisable.Click += new System.EventHandler(this.menuItemQueueDisable_Click);
            // 
            // menuItem4
            // 
            this.menuItem4.Index = 4;
            this.menuItem4.Text = "-";
            // 
            // menuItemQueueRemove
            // 
            this.menuItemQueueRemove.Enabled = false;
            this.menuItemQueueRemove.Index = 5;
            this.menuItemQueueRemove.Text = "Remove from Queue";
            this.menuItemQueueRemove.Click += new System.EventHandler(this.menuItemQueueRemove_Click);
            // 
            // menuItem3
            // 
            this.menuItem3.Index = 6;
            this.menuItem3.Text = "-";
            // 
            // menuItemQueueViewInfo
            // 
            this.menuItemQueueViewInfo.Index = 7;
            this.menuItemQueueViewInfo.Text = "Properties";
            this.menuItemQueueViewInfo.Click += new System.EventHandler(this.menuItemQueueViewInfo_Click);
            // 
            // tabPageResults
            // 
            this.tabPageResults.BackColor = System.Drawing.Color.Transparent;
            this.tabPageResults.Controls.Add(this.listViewResults);
            this.tabPageResults.Location = new System.Drawing.Point(4, 22);
            this.tabPageResults.Name = "tabPageResults";
            this.tabPageResults.Size = new System.Drawing.Size(831, 341);
            this.tabPageResults.TabIndex = 2;
            this.tabPageResults.Text = "Results";
            this.tabPageResults.UseVisualStyleBackColor = true;
            // 
            // listViewResults
            // 
            this.listViewResults.AllowColumnReorder = true;
            this.listViewResults.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeaderResultsSystem,
            this.columnHeaderResultsController,
            this.columnHeaderResultsConnect,
            this.columnHeaderResultsLogon,
            this.columnHeaderResultsAlarms,
            this.columnHeaderResultsData,
            this.columnHeaderResultsEmailOut,
            this.columnHeaderResultsDate});
            this.listViewResults.ContextMenu = this.contextMenuResults;
            this.listViewResults.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listViewResults.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.listViewResults.FullRowSelect = true;
            this.listViewResults.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.listViewResults.Location = new System.Drawing.Point(0, 0);
            this.listViewResults.Name = "listViewResults";
            this.listViewResults.Size = new System.Drawing.Size(831, 341);
            this.listViewResults.TabIndex = 2;
            this.listViewResults.UseCompatibleStateImageBehavior = false;
            this.listViewResults.View = System.Windows.Forms.View.Details;
            // 
            // columnHeaderResultsSystem
            // 
            this.columnHeaderResultsSystem.Text = "System";
            this.columnHeaderResultsSystem.Width = 106;
            // 
            // columnHeaderResultsController
            // 
            this.columnHeaderResultsController.Text = "Controller";
            this.columnHeaderResultsController.Width = 117;
            // 
            // columnHeaderResultsConnect
            // 
            this.columnHeaderResultsConnect.Text = "Connect";
            this.columnHeaderResultsConnect.Width = 75;
            // 
            // columnHeaderResultsLogon
            // 
            this.columnHeaderResultsLogon.Text = "Logon";
            this.columnHeaderResultsLogon.Width = 75;
            // 
            // columnHeaderResultsAlarms
            // 
            this.columnHeaderResultsAlarms.Text = "Get Alarms";
            this.columnHeaderResultsAlarms.Width = 75;
            // 
            // columnHeaderResultsData
            // 
            this.columnHeaderResultsData.Text = "Get Data";
            this.columnHeaderResultsData.Width = 75;
            // 
            // columnHeaderResultsEmailOut
            // 
            this.columnHeaderResultsEmailOut.Text = "Email Out";
            // 
            // columnHeaderResultsDate
            // 
            this.columnHeaderResultsDate.Text = "Date";
            this.columnHeaderResultsDate.Width = 154;
            // 
            // contextMenuResults
            // 
            this.contextMenuResults.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemResultsAddToQueue,
            this.menuItem5,
            this.menuItemResultsEnable,
            this.menuItemResultsDisable,
            this.menuItem6,
            this.menuItemResultsProperties});
            // 
            // menuItemResultsAddToQueue
            // 
            this.menuItemResultsAddToQueue.Index = 0;
            this.menuItemResultsAddToQueue.Text = "Add to Queue";
            this.menuItemResultsAddToQueue.Click += new System.EventHandler(this.menuItemResultsAddToQueue_Click);
            // 
            // menuItem5
            // 
            this.menuItem5.Index = 1;
            this.menuItem5.Text = "-";
            // 
            // menuItemResultsEnable
            // 
            this.menuItemResultsEnable.Index = 2;
            this.menuItemResultsEnable.Text = "Enable";
            this.menuItemResultsEnable.Click += new System.EventHandler(this.menuItemResultsEnable_Click);
            // 
            // menuItemResultsDisable
            // 
            this.menuItemResultsDisable.Index = 3;
            this.menuItemResultsDisable.Text = "Disable";
            this.menuItemResultsDisable.Click += new System.EventHandler(this.menuItemResultsDisable_Click);
            // 
            // menuItem6
            // 
            this.menuItem6.Index = 4;
            this.menuItem6.Text = "-";
            // 
            // menuItemResultsProperties
            // 
            this.menuItemResultsProperties.Index = 5;
            this.menuItemResultsProperties.Text = "Properties";
            this.menuItemResultsProperties.Click += new System.EventHandler(this.menuItemResultsProperties_Click);
            // 
            // tabPageAlarms
            // 
            this.tabPageAlarms.BackColor = System.Drawing.Color.Transparent;
            this.tabPageAlarms.Controls.Add(this.listViewAlarms);
            this.tabPageAlarms.Location = new System.Drawing.Point(4, 22);
            this.tabPageAlarms.Name = "tabPageAlarms";
            this.tabPageAlarms.Size = new System.Drawing.Size(831, 341);
            this.tabPageAlarms.TabIndex = 1;
            this.tabPageAlarms.Text = "Alarms";
            this.tabPageAlarms.UseVisualStyleBackColor = true;
            // 
            // listViewAlarms
            // 
            this.listViewAlarms.AllowColumnReorder = true;
            this.listViewAlarms.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeaderAlarmsSystem,
            this.columnHeaderAlarmsController,
            this.columnHeaderAlarmsIO,
            this.columnHeaderAlarmsActivity,
            this.columnHeaderAlarmsDate});
            this.listViewAlarms.ContextMenu = this.contextMenuAlarms;
            this.listViewAlarms.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listViewAlarms.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.listViewAlarms.FullRowSelect = true;
            this.listViewAlarms.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.listViewAlarms.Location = new System.Drawing.Point(0, 0);
            this.listViewAlarms.Name = "listViewAlarms";
            this.listViewAlarms.Size = new System.Drawing.Size(831, 341);
            this.listViewAlarms.TabIndex = 2;
            this.listViewAlarms.UseCompatibleStateImageBehavior = false;
            this.listViewAlarms.View = System.Windows.Forms.View.Details;
            // 
            // columnHeaderAlarmsSystem
            // 
            this.columnHeaderAlarmsSystem.Text = "System";
            this.columnHeaderAlarmsSystem.Width = 99;
            // 
            // columnHeaderAlarmsController
            // 
            this.columnHeaderAlarmsController.Text = "Controller";
            this.columnHeaderAlarmsController.Width = 152;
            // 
            // columnHeaderAlarmsIO
            // 
            this.columnHeaderAlarmsIO.Text = "I/O";
            this.columnHeaderAlarmsIO.Width = 131;
            // 
            // columnHeaderAlarmsActivity
            // 
            this.columnHeaderAlarmsActivity.Text = "Activity";
            this.columnHeaderAlarmsActivity.Width = 161;
            // 
            // columnHeaderAlarmsDate
            // 
            this.columnHeaderAlarmsDate.Text = "Date";
            this.columnHeaderAlarmsDate.Width = 122;
            // 
            // contextMenuAlarms
            // 
            this.contextMenuAlarms.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemAlarmsRemoveSelected,
            this.menuItemAlarmsRemoveAll});
            // 
            // menuItemAlarmsRemoveSelected
            // 
            this.menuItemAlarmsRemoveSelected.Index = 0;
            this.menuItemAlarmsRemoveSelected.Text = "Remove Selected Alarms From List";
            this.menuItemAlarmsRemoveSelected.Click += new System.EventHandler(this.menuItemAlarmsRemove_Click);
            // 
            // menuItemAlarmsRemoveAll
            // 
            this.menuItemAlarmsRemoveAll.Index = 1;
            this.menuItemAlarmsRemoveAll.Text = "Remove All Alarms From List";
            this.menuItemAlarmsRemoveAll.Click += new System.EventHandler(this.menuItemAlarmsRemoveAll_Click);
            // 
            // tabPageSchedules
            // 
            this.tabPageSchedules.BackColor = System.Drawing.Color.Transparent;
            this.tabPageSchedules.Controls.Add(this.tabControlSchedules);
            this.tabPageSchedules.Location = new System.Drawing.Point(4, 22);
            this.tabPageSchedules.Name = "tabPageSchedules";
            this.tabPageSchedules.Size = new System.Drawing.Size(831, 341);
            this.tabPageSchedules.TabIndex = 4;
            this.tabPageSchedules.Text = "Schedules";
            this.tabPageSchedules.UseVisualStyleBackColor = true;
            // 
            // tabControlSchedules
            // 
            this.tabControlSchedules.Controls.Add(this.tabPageHourly);
            this.tabControlSchedules.Controls.Add(this.tabPageDaily);
            this.tabControlSchedules.Controls.Add(this.tabPageWeekly);
            this.tabControlSchedules.Controls.Add(this.tabPageMonthly);
            this.tabControlSchedules.Controls.Add(this.tabPageMinutely);
            this.tabControlSchedules.Dock = System.Windows.Forms.DockStyle.Fill;
            this.tabControlSchedules.Location = new System.Drawing.Point(0, 0);
            this.tabControlSchedules.Multiline = true;
            this.tabControlSchedules.Name = "tabControlSchedules";
            this.tabControlSchedules.Padding = new System.Drawing.Point(50, 3);
            this.tabControlSchedules.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.tabControlSchedules.SelectedIndex = 0;
            this.tabControlSchedules.Size = new System.Drawing.Size(831, 341);
            this.tabControlSchedules.TabIndex = 1;
            // 
            // tabPageHourly
            // 
            this.tabPageHourly.Controls.Add(this.listViewHourly);
            this.tabPageHourly.Location = new System.Drawing.Point(4, 22);
            this.tabPageHourly.Name = "tabPageHourly";
            this.tabPageHourly.Size = new System.Drawing.Size(823, 315);
            this.tabPageHourly.TabIndex = 7;
            this.tabPageHourly.Text = "Hourly Data";
            this.tabPageHourly.UseVisualStyleBackColor = true;
            // 
            // listViewHourly
            // 
            this.listViewHourly.AllowColumnReorder = true;
            this.listViewHourly.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader16,
            this.columnHeader17,
            this.columnHeader18,
            this.columnHeader19,
            this.columnHeader20});
            this.listViewHourly.ContextMenu = this.contextMenuSchedules;
            this.listViewHourly.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listViewHourly.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.listViewHourly.FullRowSelect = true;
            this.listViewHourly.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.listViewHourly.Location = new System.Drawing.Point(0, 0);
            this.listViewHourly.Name = "listViewHourly";
            this.listViewHourly.Size = new System.Drawing.Size(823, 315);
            this.listViewHourly.TabIndex = 1;
            this.listViewHourly.UseCompatibleStateImageBehavior = false;
            this.listViewHourly.View = System.Windows.Forms.View.Details;
            // 
            // columnHeader16
            // 
            this.columnHeader16.Text = "System";
            this.columnHeader16.Width = 99;
            // 
            // columnHeader17
            // 
            this.columnHeader17.Text = "Controller";
            this.columnHeader17.Width = 115;
            // 
            // columnHeader18
            // 
            this.columnHeader18.Text = "Last Runtime";
            this.columnHeader18.Width = 120;
            // 
            // columnHeader19
            // 
            this.columnHeader19.Text = "Next Runtime";
            this.columnHeader19.Width = 156;
            // 
            // columnHeader20
            // 
            this.columnHeader20.Text = "Recurrence";
            this.columnHeader20.Width = 92;
            // 
            // contextMenuSchedules
            // 
            this.contextMenuSchedules.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemSchedAddToQueue,
            this.menuItem8,
            this.menuItemSchedEnable,
            this.menuItemSchedDisable,
            this.menuItem10,
            this.menuItemSchedProperties});
            // 
            // menuItemSchedAddToQueue
            // 
            this.menuItemSchedAddToQueue.Index = 0;
            this.menuItemSchedAddToQueue.Text = "Add to Queue";
            this.menuItemSchedAddToQueue.Click += new System.EventHandler(this.menuItemSchedAddToQueue_Click);
            // 
            // menuItem8
            // 
            this.menuItem8.Index = 1;
            this.menuItem8.Text = "-";
            // 
            // menuItemSchedEnable
            // 
            this.menuItemSchedEnable.Index = 2;
            this.menuItemSchedEnable.Text = "Enable";
            this.menuItemSchedEnable.Click += new System.EventHandler(this.menuItemSchedEnable_Click);
            // 
            // menuItemSchedDisable
            // 
            this.menuItemSchedDisable.Index = 3;
            this.menuItemSchedDisable.Text = "Disable";
            this.menuItemSchedDisable.Click += new System.EventHandler(this.menuItemSchedDisable_Click);
            // 
            // menuItem10
            // 
            this.menuItem10.Index = 4;
            this.menuItem10.Text = "-";
            // 
            // menuItemSchedProperties
            // 
            this.menuItemSchedProperties.Index = 5;
            this.menuItemSchedProperties.Text = "Properties";
            this.menuItemSchedProperties.Click += new System.EventHandler(this.menuItemSchedProperties_Click);
            // 
            // tabPageDaily
            // 
            this.tabPageDaily.Controls.Add(this.listViewDaily);
            this.tabPageDaily.ForeColor = System.Drawing.SystemColors.HotTrack;
            this.tabPageDaily.Location = new System.Drawing.Point(4, 22);
            this.tabPageDaily.Name = "tabPageDaily";
            this.tabPageDaily.Size = new System.Drawing.Size(823, 315);
            this.tabPageDaily.TabIndex = 3;
            this.tabPageDaily.Text = "Daily Data";
            this.tabPageDaily.UseVisualStyleBackColor = true;
            // 
            // listViewDaily
            // 
            this.listViewDaily.AllowColumnReorder = true;
            this.listViewDaily.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeaderSystem,
            this.columnHeaderController,
            this.columnHeaderLastRuntime,
            this.columnHeaderNextRuntime,
            this.columnHeaderRecurrence});
            this.listViewDaily.ContextMenu = this.contextMenuSchedules;
            this.listViewDaily.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listViewDaily.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.listViewDaily.FullRowSelect = true;
            this.listViewDaily.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.listViewDaily.Location = new System.Drawing.Point(0, 0);
            this.listViewDaily.Name = "listViewDaily";
            this.listViewDaily.Size = new System.Drawing.Size(823, 315);
            this.listViewDaily.TabIndex = 0;
            this.listViewDaily.UseCompatibleStateImageBehavior = false;
            this.listViewDaily.View = System.Windows.Forms.View.Details;
            // 
            // columnHeaderSystem
            // 
            this.columnHeaderSystem.Text = "System";
            this.columnHeaderSystem.Width = 99;
            // 
            // columnHeaderController
            // 
            this.columnHeaderController.Text = "Controller";
            this.columnHeaderController.Width = 115;
            // 
            // columnHeaderLastRuntime
            // 
            this.columnHeaderLastRuntime.Text = "Last Runtime";
            this.columnHeaderLastRuntime.Width = 120;
            // 
            // columnHeaderNextRuntime
            // 
            this.columnHeaderNextRuntime.Text = "Next Runtime";
            this.columnHeaderNextRuntime.Width = 156;
            // 
            // columnHeaderRecurrence
            // 
            this.columnHeaderRecurrence.Text = "Recurrence";
            this.columnHeaderRecurrence.Width = 92;
            // 
            // tabPageWeekly
            // 
            this.tabPageWeekly.Controls.Add(this.listViewWeekly);
            this.tabPageWeekly.Location = new System.Drawing.Point(4, 22);
            this.tabPageWeekly.Name = "tabPageWeekly";
            this.tabPageWeekly.Size = new System.Drawing.Size(823, 315);
            this.tabPageWeekly.TabIndex = 4;
            this.tabPageWeekly.Text = "Weekly Data";
            this.tabPageWeekly.UseVisualStyleBackColor = true;
            // 
            // listViewWeekly
            // 
            this.listViewWeekly.AllowColumnReorder = true;
            this.listViewWeekly.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader4,
            this.columnHeader5});
            this.listViewWeekly.ContextMenu = this.contextMenuSchedules;
            this.listViewWeekly.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listViewWeekly.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.listViewWeekly.FullRowSelect = true;
            this.listViewWeekly.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.listViewWeekly.Location = new System.Drawing.Point(0, 0);
            this.listViewWeekly.Name = "listViewWeekly";
            this.listViewWeekly.Size = new System.Drawing.Size(823, 315);
            this.listViewWeekly.TabIndex = 1;
            this.listViewWeekly.UseCompatibleStateImageBehavior = false;
            this.listViewWeekly.View = System.Windows.Forms.View.Details;
            // 
            // columnHeader1
            // 
            this.columnHeader1.Text = "System";
            this.columnHeader1.Width = 99;
            // 
            // columnHeader2
            // 
            this.columnHeader2.Text = "Controller";
            this.columnHeader2.Width = 115;
            // 
            // columnHeader3
            // 
            this.columnHeader3.Text = "Last Runtime";
            this.columnHeader3.Width = 120;
            // 
            // columnHeader4
            // 
            this.columnHeader4.Text = "Next Runtime";
            this.columnHeader4.Width = 156;
            // 
            // columnHeader5
            // 
            this.columnHeader5.Text = "Recurrence";
            this.columnHeader5.Width = 148;
            // 
            // tabPageMonthly
            // 
            this.tabPageMonthly.Controls.Add(this.listViewMonthly);
            this.tabPageMonthly.Location = new System.Drawing.Point(4, 22);
            this.tabPageMonthly.Name = "tabPageMonthly";
            this.tabPageMonthly.Size = new System.Drawing.Size(823, 315);
            this.tabPageMonthly.TabIndex = 5;
            this.tabPageMonthly.Text = "Monthly Data";
            this.tabPageMonthly.UseVisualStyleBackColor = true;
            // 
            // listViewMonthly
            // 
            this.listViewMonthly.AllowColumnReorder = true;
            this.listViewMonthly.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader6,
            this.columnHeader7,
            this.columnHeader8,
            this.columnHeader9,
            this.columnHeader10});
            this.listViewMonthly.ContextMenu = this.contextMenuSchedules;
            this.listViewMonthly.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listViewMonthly.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.listViewMonthly.FullRowSelect = true;
            this.listViewMonthly.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.listViewMonthly.Location = new System.Drawing.Point(0, 0);
            this.listViewMonthly.Name = "listViewMonthly";
            this.listViewMonthly.Size = new System.Drawing.Size(823, 315);
            this.listViewMonthly.TabIndex = 1;
            this.listViewMonthly.UseCompatibleStateImageBehavior = false;
            this.listViewMonthly.View = System.Windows.Forms.View.Details;
            // 
            // columnHeader6
            // 
            this.columnHeader6.Text = "System";
            this.columnHeader6.Width = 99;
            // 
            // columnHeader7
            // 
            this.columnHeader7.Text = "Controller";
            this.columnHeader7.Width = 115;
            // 
            // columnHeader8
            // 
            this.columnHeader8.Text = "Last Runtime";
            this.columnHeader8.Width = 120;
            // 
            // columnHeader9
            // 
            this.columnHeader9.Text = "Next Runtime";
            this.columnHeader9.Width = 156;
            // 
            // columnHeader10
            // 
            this.columnHeader10.Text = "Recurrence";
            this.columnHeader10.Width = 155;
            // 
            // tabPageMinutely
            // 
            this.tabPageMinutely.Controls.Add(this.listViewMinutely);
            this.tabPageMinutely.Location = new System.Drawing.Point(4, 22);
            this.tabPageMinutely.Name = "tabPageMinutely";
            this.tabPageMinutely.Size = new System.Drawing.Size(823, 315);
            this.tabPageMinutely.TabIndex = 6;
            this.tabPageMinutely.Text = "Minutely Alarms";
            this.tabPageMinutely.UseVisualStyleBackColor = true;
            // 
            // listViewMinutely
            // 
            this.listViewMinutely.AllowColumnReorder = true;
            this.listViewMinutely.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader11,
            this.columnHeader12,
            this.columnHeader13,
            this.columnHeader14,
            this.columnHeader15});
            this.listViewMinutely.ContextMenu = this.contextMenuSchedules;
            this.listViewMinutely.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listViewMinutely.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.listViewMinutely.FullRowSelect = true;
            this.listViewMinutely.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.listViewMinutely.Location = new System.Drawing.Point(0, 0);
            this.listViewMinutely.Name = "listViewMinutely";
            this.listViewMinutely.Size = new System.Drawing.Size(823, 315);
            this.listViewMinutely.TabIndex = 1;
            this.listViewMinutely.UseCompatibleStateImageBehavior = false;
            this.listViewMinutely.View = System.Windows.Forms.View.Details;
            // 
            // columnHeader11
            // 
            this.columnHeader11.Text = "System";
            this.columnHeader11.Width = 99;
            // 
            // columnHeader12
            // 
            this.columnHeader12.Text = "Controller";
            this.columnHeader12.Width = 115;
            // 
            // columnHeader13
            // 
            this.columnHeader13.Text = "Last Runtime";
            this.columnHeader13.Width = 120;
            // 
            // columnHeader14
            // 
            this.columnHeader14.Text = "Next Runtime";
            this.columnHeader14.Width = 156;
            // 
            // columnHeader15
            // 
            this.columnHeader15.Text = "Recurrence";
            this.columnHeader15.Width = 147;
            // 
            // contextMenuNotifyIcon
            // 
            this.contextMenuNotifyIcon.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemQueue,
            this.menuItemAlarms,
            this.menuItemHistory,
            this.menuItemSchedules,
            this.menuItem21,
            this.menuItemStart,
            this.menuItemStop,
            this.menuItem2,
            this.menuItemExit});
            // 
            // menuItemQueue
            // 
            this.menuItemQueue.Index = 0;
            this.menuItemQueue.Text = "Queue";
            this.menuItemQueue.Click += new System.EventHandler(this.SelectTab);
            // 
            // menuItemAlarms
            // 
            this.menuItemAlarms.Index = 1;
            this.menuItemAlarms.Text = "Alarms";
            this.menuItemAlarms.Click += new System.EventHandler(this.SelectTab);
            // 
            // menuItemHistory
            // 
            this.menuItemHistory.Index = 2;
            this.menuItemHistory.Text = "&Results";
            this.menuItemHistory.Click += new System.EventHandler(this.SelectTab);
            // 
            // menuItemSchedules
            // 
            this.menuItemSchedules.Index = 3;
            this.menuItemSchedules.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemDaily,
            this.menuItemWeekly,
            this.menuItemMonthly,
            this.menuItemMinutely,
            this.menuItemHourly});
            this.menuItemSchedules.Text = "Schedules";
            // 
            // menuItemDaily
            // 
            this.menuItemDaily.Index = 0;
            this.menuItemDaily.Text = "Daily Data";
            this.menuItemDaily.Click += new System.EventHandler(this.SelectTab);
            // 
            // menuItemWeekly
            // 
            this.menuItemWeekly.Index = 1;
            this.menuItemWeekly.Text = "Weekly Data";
            this.menuItemWeekly.Click += new System.EventHandler(this.SelectTab);
            // 
            // menuItemMonthly
            // 
            this.menuItemMonthly.Index = 2;
            this.menuItemMonthly.Text = "Monthly Data";
            this.menuItemMonthly.Click += new System.EventHandler(this.SelectTab);
            // 
            // menuItemMinutely
            // 
            this.menuItemMinutely.Index = 3;
            this.menuItemMinutely.Text = "Minutely Alarms";
            this.menuItemMinutely.Click += new System.EventHandler(this.SelectTab);
            // 
            // menuItem21
            // 
            this.menuItem21.Index = 4;
            this.menuItem21.Text = "-";
            // 
            // menuItemStart
            // 
            this.menuItemStart.Index = 5;
            this.menuItemStart.Text = "&Start";
            this.menuItemStart.Click += new System.EventHandler(this.menuItemMainStart_Click);
            // 
            // menuItemStop
            // 
            this.menuItemStop.Enabled = false;
            this.menuItemStop.Index = 6;
            this.menuItemStop.Text = "S&top";
            this.menuItemStop.Click += new System.EventHandler(this.menuItemMainStop_Click);
            // 
            // menuItem2
            // 
            this.menuItem2.Index = 7;
            this.menuItem2.Text = "-";
            // 
            // menuItemExit
            // 
            this.menuItemExit.Index = 8;
            this.menuItemExit.Text = "E&xit";
            this.menuItemExit.Click += new System.EventHandler(this.menuItemMainExit_Click);
            // 
            // notifyIcon1
            // 
            this.notifyIcon1.ContextMenu = this.contextMenuNotifyIcon;
            this.notifyIcon1.Icon = ((System.Drawing.Icon)(resources.GetObject("notifyIcon1.Icon")));
            this.notifyIcon1.Text = "Seldatix AutoPoll";
            this.notifyIcon1.Visible = true;
            this.notifyIcon1.Click += new System.EventHandler(this.notifyIcon1_Click);
            // 
            // statusBar1
            // 
            this.statusBar1.Location = new System.Drawing.Point(0, 413);
            this.statusBar1.Name = "statusBar1";
            this.statusBar1.Panels.AddRange(new System.Windows.Forms.StatusBarPanel[] {
            this.statusBarPanelClock,
            this.statusBarPanelStarted,
            this.statusBarPanelExecute});
            this.statusBar1.ShowPanels = true;
            this.statusBar1.Size = new System.Drawing.Size(839, 22);
            this.statusBar1.TabIndex = 1;
            // 
            // statusBarPanelClock
            // 
            this.statusBarPanelClock.Icon = ((System.Drawing.Icon)(resources.GetObject("statusBarPanelClock.Icon")));
            this.statusBarPanelClock.Name = "statusBarPanelClock";
            this.statusBarPanelClock.Text = "Clock";
            // 
            // statusBarPanelStarted
            // 
            this.statusBarPanelStarted.Icon = ((System.Drawing.Icon)(resources.GetObject("statusBarPanelStarted.Icon")));
            this.statusBarPanelStarted.Name = "statusBarPanelStarted";
            this.statusBarPanelStarted.Text = "Stopped";
            this.statusBarPanelStarted.ToolTipText = "AutoPoll is currently not running";
            // 
            // statusBarPanelExecute
            // 
            this.statusBarPanelExecute.AutoSize = System.Windows.Forms.StatusBarPanelAutoSize.Contents;
            this.statusBarPanelExecute.Icon = ((System.Drawing.Icon)(resources.GetObject("statusBarPanelExecute.Icon")));
            this.statusBarPanelExecute.Name = "statusBarPanelExecute";
            this.statusBarPanelExecute.Text = "Waiting";
            this.statusBarPanelExecute.ToolTipText = "AutoPoll is waiting to run a schedule";
            this.statusBarPanelExecute.Width = 73;
            // 
            // timerClockDisplay
            // 
            this.timerClockDisplay.Interval = 1000;
            this.timerClockDisplay.Tick += new System.EventHandler(this.timerClockDisplay_Tick);
            // 
            // timerDueIn
            // 
            this.timerDueIn.Enabled = true;
            this.timerDueIn.Interval = 60000;
            this.timerDueIn.Tick += new System.EventHandler(this.timerDueIn_Tick);
            // 
            // imageList16x16
            // 
            this.imageList16x16.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList16x16.ImageStream")));
            // Placeholder art: the .resx holds no ImageStream, so the list gets 5 blank images.
            for (int i = 0; i < 5; i++) this.imageList16x16.Images.Add(new System.Drawing.Bitmap(16, 16));
            this.imageList16x16.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList16x16.Images.SetKeyName(0, "");
            this.imageList16x16.Images.SetKeyName(1, "");
            this.imageList16x16.Images.SetKeyName(2, "");
            this.imageList16x16.Images.SetKeyName(3, "");
            this.imageList16x16.Images.SetKeyName(4, "");
            // 
            // toolBar1
            // 
            this.toolBar1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.toolBar1.Buttons.AddRange(new System.Windows.Forms.ToolBarButton[] {
            this.toolBarButtonStart,
            this.toolBarButtonStop,
            this.toolBarButtonMinimize,
            this.toolBarButtonOpenSeldatix,
            this.toolBarButtonHideSeldatix});
            this.toolBar1.DropDownArrows = true;
            this.toolBar1.ImageList = this.imageList32x32;
            this.toolBar1.Location = new System.Drawing.Point(0, 0);
            this.toolBar1.Name = "toolBar1";
            this.toolBar1.ShowToolTips = true;
            this.toolBar1.Size = new System.Drawing.Size(839, 46);
            this.toolBar1.TabIndex = 2;
            this.toolBar1.TextAlign = System.Windows.Forms.ToolBarTextAlign.Right;
            this.toolBar1.ButtonClick += new System.Windows.Forms.ToolBarButtonClickEventHandler(this.toolBar1_ButtonClick);
            // 
            // toolBarButtonStart
            // 
            this.toolBarButtonStart.ImageIndex = 1;
            this.toolBarButtonStart.Name = "toolBarButtonStart";
            this.toolBarButtonStart.Text = "Start";
            this.toolBarButtonStart.ToolTipText = "Start executing AutoPoll schedules";
            // 
            // toolBarButtonStop
            // 
            this.toolBarButtonStop.ImageIndex = 2;
            this.toolBarButtonStop.Name = "toolBarButtonStop";
            this.toolBarButtonStop.Pushed = true;
            this.toolBarButtonStop.Text = "Stop";
            this.toolBarButtonStop.ToolTipText = "Stop executing AutoPoll Schedules";
            // 
            // toolBarButtonMinimize
            // 
            this.toolBarButtonMinimize.ImageIndex = 3;
            this.toolBarButtonMinimize.Name = "toolBarButtonMinimize";
            this.toolBarButtonMinimize.Text = "Minimize";
            this.toolBarButtonMinimize.ToolTipText = "Minimize AutoPoll Manager to the System Tray";
            // 
            // toolBarButtonOpenSeldatix
            // 
            this.toolBarButtonOpenSeldatix.ImageIndex = 6;
            this.toolBarButtonOpenSeldatix.Name = "toolBarButtonOpenSeldatix";
            this.toolBarButtonOpenSeldatix.Text = "Open Seldatix";
            this.toolBarButtonOpenSeldatix.ToolTipText = "Open the main Seldatix window";
            // 
            // toolBarButtonHideSeldatix
            // 
            this.toolBarButtonHideSeldatix.ImageIndex = 5;
            this.toolBarButtonHideSeldatix.Name = "toolBarButtonHideSeldatix";
            this.toolBarButtonHideSeldatix.Text = "Hide Seldatix";
            this.toolBarButtonHideSeldatix.ToolTipText = "Hides the main Seldatix window";
            // 
            // imageList32x32
            // 
            this.imageList32x32.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList32x32.ImageStream")));
            // Placeholder art: the .resx holds no ImageStream, so the list gets 7 blank images.
            for (int i = 0; i < 7; i++) this.imageList32x32.Images.Add(new System.Drawing.Bitmap(32, 32));
            this.imageList32x32.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList32x32.Images.SetKeyName(0, "");
            this.imageList32x32.Images.SetKeyName(1, "");
            this.imageList32x32.Images.SetKeyName(2, "");
            this.imageList32x32.Images.SetKeyName(3, "");
            this.imageList32x32.Images.SetKeyName(4, "");
            this.imageList32x32.Images.SetKeyName(5, "ftprush_uninstall.ico");
            this.imageList32x32.Images.SetKeyName(6, "ftprush.ico");
            // 
            // menuItemSchedHourly
            // 
            this.menuItemSchedHourly.Index = 4;
            this.menuItemSchedHourly.Text = "&Hourly Data";
            this.menuItemSchedHourly.Click += new System.EventHandler(this.SelectTab);
            // 
            // menuItemHourly
            // 
            this.menuItemHourly.Index = 4;
            this.menuItemHourly.Text = "Hourly Data";
            this.menuItemHourly.Click += new System.EventHandler(this.SelectTab);
            //                           
            // Manager
            //                           
            this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
            this.ClientSize = new System.Drawing.Size(839, 435);
            this.Controls.Add(this.tabControlAutoPoll);
            this.Controls.Add(this.statusBar1);
            this.Controls.Add(this.toolBar1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.Menu = this.mainMenuAutoPoll;
            this.MinimizeBox = false;
            this.Name = "Manager";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Seldatix AutoPoll Manager";
            this.Load += new System.EventHandler(this.Manager_Load);
            this.tabControlAutoPoll.ResumeLayout(false);
            this.tabPageQueue.ResumeLayout(false);
            this.tabPageResults.ResumeLayout(false);
            this.tabPageAlarms.ResumeLayout(false);
            this.tabPageSchedules.ResumeLayout(false);
            this.tabControlSchedules.ResumeLayout(false);
            this.tabPageHourly.ResumeLayout(false);
            this.tabPageDaily.ResumeLayout(false);
            this.tabPageWeekly.ResumeLayout(false);
            this.tabPageMonthly.ResumeLayout(false);
            this.tabPageMinutely.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.statusBarPanelClock)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.statusBarPanelStarted)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.statusBarPanelExecute)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
 
        /// <summary>
        /// Sets the toolbar state, then asks the engine to start. Menu items and the status bar
        /// change only when the engine raises Started, which is handled by autoPoll_Started.
        /// </summary>
        private void Start()
        {
            this.toolBarButtonStart.Pushed = true;
            this.toolBarButtonStop.Pushed = false;
            autoPoll.Start();
            IsStarted = true;
        }
        /// <summary>
        /// Public entry point that lets other code start polling with the same steps as the Start
        /// menu item and toolbar button.
        /// </summary>
        public void ExecuteAutoPollSchedules()
        {
            Start();
        }

        /// <summary>
        /// Clears IsStarted before stopping the engine, the reverse of Start, so the flag already
        /// reads false while the engine is still shutting down.
        /// </summary>
        private void Stop()
        {
            IsStarted = false;
            this.toolBarButtonStart.Pushed = false;
            this.toolBarButtonStop.Pushed = true;
            autoPoll.Stop();
        }

        /// <summary>
        /// Hides the window into the tray whenever MinimumSize changes. Base is not called, so the
        /// MinimumSizeChanged event is never raised to any subscriber.
        /// </summary>
        protected override void OnMinimumSizeChanged(EventArgs e)
        {
            this.Hide();
            return;
        }

        /// <summary>
        /// Shared by the main menu's Start item and the tray menu's Start item, which
        /// InitializeComponent wires to the same handler.
        /// </summary>
        private void menuItemMainStart_Click(object sender, EventArgs e)
        {
            Start();
        }

        /// <summary>
        /// Shared by the Stop items in both the main menu and the tray menu.
        /// </summary>
        private void menuItemMainStop_Click(object sender, EventArgs e)
        {
            Stop();
        }

        /// <summary>
        /// Refreshes only the five schedule lists. The queue and results are left alone, because
        /// HandleScheduleExecutedSafely, the caller, has already updated those rows itself.
        /// </summary>
        private void SyncWithMasterLists(bool syncSchedulesOnly)
        {
            SyncWithMasterLists(true, true, true, true, true, false, false);
        }
        /// <summary>
        /// Full refresh of all seven views. It is used at construction, on load, after
        /// AutoPollUpdated, on the engine's RefreshOccurred event and when an execution result
        /// cannot be shown row by row.
        /// </summary>
        private void SyncWithMasterLists()
        {
            SyncWithMasterLists(true, true, true, true, true, true, true);
        }
        /// <summary>
        /// For each requested list, rows are first added or updated from the engine's collection,
        /// then rows whose AutoPollID is no longer in that collection are removed. When called from
        /// another thread, the call is re-posted through the parameterless overload, so it runs as
        /// a full sync whatever flags were passed. Any exception stops the remaining lists from
        /// syncing and shows a message box.
        /// </summary>
        private void SyncWithMasterLists(bool syncMinutelySchedules, bool syncHourlySchedules, bool syncDailySchedules, bool syncWeeklySchedules, bool syncMonthlySchedules, bool syncQueue, bool syncResults)
        {
            if (this.InvokeRequired)
            {
                SyncWithMasterListsSafely safely = new SyncWithMasterListsSafely(SyncWithMasterLists);
                this.Invoke(safely);
                return;
            }

            try
            {
                if (syncMinutelySchedules)
                {
                    // The add step replaces a row with the same AutoPollID or appends a new one,
                    // so running the sync twice does not duplicate rows.
                    foreach (Minutely schedule in autoPoll.MinutelySchedules)
                    {
                        AddMinutelySchedule(schedule);
                    }
                    // Removal pass. The list is re-checked against the engine's collection row by
                    // row, and each check is a linear scan, so cost grows with rows times
                    // schedules.
                    for (int t = 0; t < listViewMinutely.Items.Count; t++)
                    {
                        Minutely sched = (Minutely)listViewMinutely.Items[t].Tag;
                        bool foundMatch = false;
                        foreach (Minutely schedule in autoPoll.MinutelySchedules)
                        {
                            if (sched.AutoPollID == schedule.AutoPollID)
                            {
                                foundMatch = true;
                                break;
                            }
                        }
                        if (foundMatch == false)
                        {
                            listViewMinutely.Items.RemoveAt(t);
                            // Steps back after RemoveAt so the row that slid into this index is
                            // not skipped. With rows A, B, C and B gone, removing at 1 sets the
                            // index to 0, the loop increments it to 1, and C is checked next.
                            t--;
                        }
                    }
                }

                if (syncHourlySchedules)
                {
                    foreach (Hourly schedule in autoPoll.HourlySchedules)
                    {
                        AddHourlySchedule(schedule);
                    }
                    for (int t = 0; t < listViewHourly.Items.Count; t++)
                    {
                        Hourly sched = (Hourly)listViewHourly.Items[t].Tag;
                        bool foundMatch = false;
                        foreach (Hourly schedule in autoPoll.HourlySchedules)
                        {
                            if (sched.AutoPollID == schedule.AutoPollID)
                            {
                                foundMatch = true;
                                break;
                            }
                        }
                        if (foundMatch == false)
                        {
                            listViewHourly.Items.RemoveAt(t);
                            t--;
                        }
                    }
                }

                if (syncDailySchedules)
                {
                    foreach (Daily schedule in autoPoll.DailySchedules)
                    {
                        AddDailySchedule(schedule);
                    }
                    for (int t = 0; t < listViewDaily.Items.Count; t++)
                    {
                        Daily sched = (Daily)listViewDaily.Items[t].Tag;
                        bool foundMatch = false;
                        foreach (Daily schedule in autoPoll.DailySchedules)
                        {
                            if (sched.AutoPollID == schedule.AutoPollID)
                            {
                                foundMatch = true;
                                break;
                            }
                        }
                        if (foundMatch == false)
                        {
                            listViewDaily.Items.RemoveAt(t);
                            t--;
                        }
                    }
                }

                if (syncWeeklySchedules)
                {
                    foreach (Weekly schedule in autoPoll.WeeklySchedules)
                    {
                        AddWeeklySchedule(schedule);
                    }
                    for (int t = 0; t < listViewWeekly.Items.Count; t++)
                    {
                        Weekly sched = (Weekly)listViewWeekly.Items[t].Tag;
                        bool foundMatch = false;
                        foreach (Weekly schedule in autoPoll.WeeklySchedules)
                        {
                            if (sched.AutoPollID == schedule.AutoPollID)
                            {
                                foundMatch = true;
                                break;
                            }
                        }
                        if (foundMatch == false)
                        {
                            listViewWeekly.Items.RemoveAt(t);
                            t--;
                        }
                    }
                }

                if (syncMonthlySchedules)
                {
                    foreach (Monthly schedule in autoPoll.MonthlySchedules)
                    {
                        AddMonthlySchedule(schedule);
                    }
                    for (int t = 0; t < listViewMonthly.Items.Count; t++)
                    {
                        Monthly sched = (Monthly)listViewMonthly.Items[t].Tag;
                        bool foundMatch = false;
                        foreach (Monthly schedule in autoPoll.MonthlySchedules)
                        {
                            if (sched.AutoPollID == schedule.AutoPollID)
                            {
                                foundMatch = true;
                                break;
                            }
                        }
                        if (foundMatch == false)
                        {
                            listViewMonthly.Items.RemoveAt(t);
                            t--;
                        }
                    }
                }

                // The queue view is reconciled the same way against the engine's Queue, which
                // holds schedules of any recurrence type under the Schedule base type.
                if (syncQueue)
                {
                    foreach(Schedule schedule in autoPoll.Queue)
                    {                        
                        AddScheduleToQueue(schedule);
                    }
                    for (int t = 0; t < listViewQueue.Items.Count; t++)
                    {
                        Schedule tmpSchedule = (Schedule)listViewQueue.Items[t].Tag;
                        bool foundMatch = false;
                        foreach (Schedule schedule in autoPoll.Queue)
                        {
                            if (tmpSchedule.AutoPollID == schedule.AutoPollID)
                            {
                                foundMatch = true;
                                break;
                            }
                        }
                        if (foundMatch == false)
                        {
                            listViewQueue.Items.RemoveAt(t);
                            t--;
                        }
                    }
                }

                // Results are only added or updated, never removed here, so a result row stays
                // after its schedule disappears from the engine.
                if (syncResults)
                {
                    foreach (Result result in autoPoll.Results)
                    {
                        AddResult(result);
                    }
                }
            }
            catch(Exception e)
            {
                // Concatenating a null InnerException adds nothing, so the message simply shows an
                // empty value in that slot.
                MessageBox.Show("Exception Error in AutoPolling.Forms.Manager.SyncWithMasterLists()!\r\n\r\nInner Exception: " + e.InnerException + "\r\n\r\nMessage: " + e.Message + "\r\n\r\nSource: " + e.Source + "\r\n\r\nStackTrace: " + e.StackTrace);
            }
        }

        /// <summary>
        /// Adds one row per alarm in the result, with the Result itself as the Tag rather than the
        /// alarm. An alarm is skipped when a row with the same five displayed texts already exists.
        /// Because the timestamp is shown to the minute, two alarms on the same I/O with the same
        /// activity 40 seconds apart in one minute produce identical text, and only the first gets
        /// a row.
        /// </summary>
        private void AddAlarms(Result result)
        {
            // The check is made on the alarms list, but Invoke is called on the form. Both belong
            // to the UI thread, so re-entering AddAlarms there succeeds.
            if (this.listViewAlarms.InvokeRequired)
            {
                AddResultSafely safely = new AddResultSafely(AddAlarms);
                this.Invoke(safely,result);
                return;
            }

            try
            {
                // BeginUpdate holds repainting until EndUpdate, so adding many alarms redraws the
                // list once.
                this.listViewAlarms.BeginUpdate();
                foreach (Alarm alarm in result.Alarms)
                {
                    if (!DuplicateAlarmExistsInAlarmListView(result.Schedule.SystemName, result.Schedule.ControllerName, alarm.IOName, alarm.Activity, alarm.Timestamp.ToString("ddd, MMM-d @h:mm tt")))
                    {
                        ListViewItem item = new ListViewItem();
                        item.Tag = result;
                        item.Text = result.Schedule.SystemName;
                        item.SubItems.Add(result.Schedule.ControllerName);
                        item.SubItems.Add(alarm.IOName);
                        item.SubItems.Add(alarm.Activity);
                        item.SubItems.Add(alarm.Timestamp.ToString("ddd, MMM-d @h:mm tt"));
                        this.listViewAlarms.Items.Add(item);
                    }
                }
                this.listViewAlarms.EndUpdate();
            }
            catch(Exception e)
            {
                MessageBox.Show("Exception Error in AutoPolling.Forms.Manager.AddAlarms()!\r\n\r\nInner Exception: " + e.InnerException + "\r\n\r\nMessage: " + e.Message + "\r\n\r\nSource: " + e.Source + "\r\n\r\nStackTrace: " + e.StackTrace);
            }

        }

        /// <summary>
        /// Compares against the displayed text, where SubItems[0] is the row's main Text. Rows that
        /// do not have exactly five cells are never treated as duplicates. Each call scans the
        /// whole list.
        /// </summary>
        private bool DuplicateAlarmExistsInAlarmListView(string systemName, string controllerName, string ioName, string activity, string timestamp)
        {
            bool duplicateFound = false;
            foreach (ListViewItem item in listViewAlarms.Items)
            {
                if (item.SubItems.Count == 5)
                {
                    if (item.SubItems[0].Text == systemName && item.SubItems[1].Text == controllerName && item.SubItems[2].Text == ioName && item.SubItems[3].Text == activity && item.SubItems[4].Text == timestamp)
                    {
                        duplicateFound = true;
                        break;
                    }
                }
            }
            return duplicateFound;
        }

        /// <summary>
        /// Builds one eight-cell row in column order: System, Controller, Connect, Logon, Get
        /// Alarms, Get Data, Email Out, Date. A row for the same schedule is replaced, so the list
        /// shows each schedule's latest outcome rather than a history.
        /// </summary>
        private void AddResult(Result result)
        {
            if (this.listViewResults.InvokeRequired)
            {
                AddResultSafely safely = new AddResultSafely(AddResult);
                this.Invoke(safely, result);
                return;
            }

            try
            {
                this.listViewResults.BeginUpdate();
                ListViewItem item = new ListViewItem();
                item.Tag = result;
                item.Text = result.Schedule.SystemName;
                // Minutely schedules fetch alarms, not data, so Get Data is left blank. Email Out
                // shows N/A when no alarms came back, since nothing needed to be sent. Other
                // recurrences leave Get Alarms blank and always report the email outcome.
                if (result.Schedule.Recurrence == Schedule.RecurrenceType.Minutely)
                {
                    item.SubItems.Add(result.Schedule.ControllerName);
                    item.SubItems.Add(result.ConnectSuccess ? "Success" : "Fail");
                    item.SubItems.Add(result.LogonSuccess ? "Success" : "Fail");
                    item.SubItems.Add(result.DownloadAlarmsSuccess ? "Success" : "Fail");
                    item.SubItems.Add("");
                    if (result.Alarms.Count > 0)
                    {
                        item.SubItems.Add(result.EmailNotificationSuccess ? "Success" : "Fail");
                    }
                    else
                    {
                        item.SubItems.Add("N/A");
                    }
                    item.SubItems.Add(result.DateOfResult.ToString("ddd, MMM-d @h:mm tt"));
                }
                else
                {
                    item.SubItems.Add(result.Schedule.ControllerName);
                    item.SubItems.Add(result.ConnectSuccess ? "Success" : "Fail");
                    item.SubItems.Add(result.LogonSuccess ? "Success" : "Fail");
                    item.SubItems.Add("");
                    item.SubItems.Add(result.DownloadDataSuccess ? "Success" : "Fail");
                    item.SubItems.Add(result.EmailNotificationSuccess ? "Success" : "Fail");
                    item.SubItems.Add(result.DateOfResult.ToString("ddd, MMM-d @h:mm tt"));
                }
                
                bool newResult = true;
                for (int t = 0; t < listViewResults.Items.Count; t++)
                {
                    Result tmpResult = (Result)listViewResults.Items[t].Tag;
                    // A row matches either by Result.Equals or by the same schedule ID, so a new
                    // Result object for a schedule that already has a row takes over that row.
                    if (tmpResult.Equals(result) || (tmpResult.Schedule.AutoPollID == result.Schedule.AutoPollID))
                    {
                        listViewResults.Items[t] = item;
                        newResult = false;
                    }
                }
                if (newResult)
                {
                    this.listViewResults.Items.Add(item);
                }

                this.listViewResults.EndUpdate();
            }
            catch (Exception e)
            {
                MessageBox.Show("Exception Error in AutoPolling.Forms.Manager.AddResult()!\r\n\r\nInner Exception: " + e.InnerException + "\r\n\r\nMessage: " + e.Message + "\r\n\r\nSource: " + e.Source + "\r\n\r\nStackTrace: " + e.StackTrace);
            }
        }

        /// <summary>
        /// Upserts one row for a minutely schedule. The recurrence text has two special cases: an
        /// interval of 1 shows "Every minute" and 1440 (24 × 60) shows "Once a day". Any other
        /// value, for example 15, shows "Every 15 minutes".
        /// </summary>
        private void AddMinutelySchedule(Minutely schedule)
        {
            if (this.listViewMinutely.InvokeRequired)
            {
                AddMinutelyScheduleSafely safely = new AddMinutelyScheduleSafely(AddMinutelySchedule);
                this.Invoke(safely, schedule);
                return;
            }

            try
            {
                this.listViewMinutely.BeginUpdate();
                ListViewItem item = new ListViewItem();
                item.Tag = schedule;
                item.Text = schedule.SystemName;
                item.SubItems.Add(schedule.ControllerName);
                item.SubItems.Add(schedule.LastRunTime.ToString("ddd, MMM-d @h:mm tt")); ;
                item.SubItems.Add(schedule.NextRunTime.ToString("ddd, MMM-d @h:mm tt"));
                if (schedule.EveryXMinutes == 1)
                {
                    item.SubItems.Add("Every minute");
                }
                else if (schedule.EveryXMinutes == 1440)
                {
                    item.SubItems.Add("Once a day");
                }
                else
                {
                    item.SubItems.Add("Every " + schedule.EveryXMinutes + " minutes");
                }

                // Upsert by AutoPollID. Every matching row is overwritten with the new item, and
                // only when none matches is the item appended. The same pattern repeats in the
                // hourly, daily, weekly, monthly and queue adders.
                bool newItem = true;
                for (int t = 0; t < listViewMinutely.Items.Count; t++)
                {
                    Minutely tmpSchedule = (Minutely)listViewMinutely.Items[t].Tag;
                    if (tmpSchedule.AutoPollID == schedule.AutoPollID)
                    {
                        listViewMinutely.Items[t] = item;
                        newItem = false;
                    }
                }
                if (newItem)
                {
                    this.listViewMinutely.Items.Add(item);
                }
                this.listViewMinutely.EndUpdate();
            }
            catch (Exception e)
            {
                MessageBox.Show("Exception Error in AutoPolling.Forms.Manager.AddMinutelySchedules()!\r\n\r\nInner Exception: " + e.InnerException + "\r\n\r\nMessage: " + e.Message + "\r\n\r\nSource: " + e.Source + "\r\n\r\nStackTrace: " + e.StackTrace);
            }
        }

        /// <summary>
        /// Hourly rows read "Every hour" for an interval of 1, and otherwise, for example with 6,
        /// "Every 6 hours".
        /// </summary>
        private void AddHourlySchedule(Hourly schedule)
        {
            if (this.listViewHourly.InvokeRequired)
            {
                AddHourlyScheduleSafely safely = new AddHourlyScheduleSafely(AddHourlySchedule);
                this.Invoke(safely, schedule);
                return;
            }

            try
            {
                this.listViewHourly.BeginUpdate();
                ListViewItem item = new ListViewItem();
                item.Tag = schedule;
                item.Text = schedule.SystemName;
                item.SubItems.Add(schedule.ControllerName);
                item.SubItems.Add(schedule.LastRunTime.ToString("ddd, MMM-d @h:mm tt")); ;
                item.SubItems.Add(schedule.NextRunTime.ToString("ddd, MMM-d @h:mm tt"));
                if (schedule.EveryXHours == 1)
                {
                    item.SubItems.Add("Every hour");
                }
                else
                {
                    item.SubItems.Add("Every " + schedule.EveryXHours + " hours");
                }

                bool newItem = true;
                for (int t = 0; t < listViewHourly.Items.Count; t++)
                {
                    Hourly tmpSchedule = (Hourly)listViewHourly.Items[t].Tag;
                    if (tmpSchedule.AutoPollID == schedule.AutoPollID)
                    {
                        listViewHourly.Items[t] = item;
                        newItem = false;
                    }
                }
                if (newItem)
                {
                    this.listViewHourly.Items.Add(item);
                }
                this.listViewHourly.EndUpdate();
            }
            catch (Exception e)
            {
                MessageBox.Show("Exception Error in AutoPolling.Forms.Manager.AddHourlySchedule()!\r\n\r\nInner Exception: " + e.InnerException + "\r\n\r\nMessage: " + e.Message + "\r\n\r\nSource: " + e.Source + "\r\n\r\nStackTrace: " + e.StackTrace);
            }
        }

        /// <summary>
        /// Daily rows read "Every day" for 1. Otherwise the number is inserted before the literal "
        /// day", so 3 gives "Every 3 day".
        /// </summary>
        private void AddDailySchedule(Daily schedule)
        {
            if (this.listViewDaily.InvokeRequired)
            {
                AddDailyScheduleSafely safely = new AddDailyScheduleSafely(AddDailySchedule);
                this.Invoke(safely, schedule);
                return;
            }

            try
            {
                this.listViewDaily.BeginUpdate();
                ListViewItem item = new ListViewItem();
                item.Tag = schedule;
                item.Text = schedule.SystemName;
                item.SubItems.Add(schedule.ControllerName);
                item.SubItems.Add(schedule.LastRunTime.ToString("ddd, MMM-d @h:mm tt")); ;
                item.SubItems.Add(schedule.NextRunTime.ToString("ddd, MMM-d @h:mm tt"));
                if (schedule.EveryXDays == 1)
                {
                    item.SubItems.Add("Every day");
                }
                else
                {
                    item.SubItems.Add("Every " + schedule.EveryXDays + " day");
                }

                bool newItem = true;
                for (int t = 0; t < listViewDaily.Items.Count; t++)
                {
                    Daily tmpSchedule = (Daily)listViewDaily.Items[t].Tag;
                    if (tmpSchedule.AutoPollID == schedule.AutoPollID)
                    {
                        listViewDaily.Items[t] = item;
                        newItem = false;
                    }
                }
                if (newItem)
                {
                    this.listViewDaily.Items.Add(item);
                }
                this.listViewDaily.EndUpdate();
            }
            catch (Exception e)
            {
                MessageBox.Show("Exception Error in AutoPolling.Forms.Manager.AddDailySchedule()!\r\n\r\nInner Exception: " + e.InnerException + "\r\n\r\nMessage: " + e.Message + "\r\n\r\nSource: " + e.Source + "\r\n\r\nStackTrace: " + e.StackTrace);
            }
        }

        /// <summary>
        /// Weekly rows read "Every week" for 1, and for example "Every 2 weeks" for 2.
        /// </summary>
        private void AddWeeklySchedule(Weekly schedule)
        {
            if (this.listViewWeekly.InvokeRequired)
            {
                AddWeeklyScheduleSafely safely = new AddWeeklyScheduleSafely(AddWeeklySchedule);
                this.Invoke(safely, schedule);
                return;
            }

            try
            {
                this.listViewWeekly.BeginUpdate();
                ListViewItem item = new ListViewItem();
                item.Tag = schedule;
                item.Text = schedule.SystemName;
                item.SubItems.Add(schedule.ControllerName);
                item.SubItems.Add(schedule.LastRunTime.ToString("ddd, MMM-d @h:mm tt")); ;
                item.SubItems.Add(schedule.NextRunTime.ToString("ddd, MMM-d @h:mm tt"));
                if (schedule.EveryXWeeks == 1)
                {
                    item.SubItems.Add("Every week");
                }
                else
                {
                    item.SubItems.Add("Every " + schedule.EveryXWeeks + " weeks");
                }

                bool newItem = true;
                for (int t = 0; t < listViewWeekly.Items.Count; t++)
                {
                    Weekly tmpSchedule = (Weekly)listViewWeekly.Items[t].Tag;
                    if (tmpSchedule.AutoPollID == schedule.AutoPollID)
                    {
                        listViewWeekly.Items[t] = item;
                        newItem = false;
                    }
                }
                if (newItem)
                {
                    this.listViewWeekly.Items.Add(item);
                }
                this.listViewWeekly.EndUpdate();
            }
            catch (Exception e)
            {
                MessageBox.Show("Exception Error in AutoPolling.Forms.Manager.AddWeeklySchedule()!\r\n\r\nInner Exception: " + e.InnerException + "\r\n\r\nMessage: " + e.Message + "\r\n\r\nSource: " + e.Source + "\r\n\r\nStackTrace: " + e.StackTrace);
            }
        }

        /// <summary>
        /// RunOnLastDay takes precedence, and DayOfMonthToRun is shown only when it is false, for
        /// example "Day 15 of every month".
        /// </summary>
        private void AddMonthlySchedule(Monthly schedule)
        {
            if (this.listViewMonthly.InvokeRequired)
            {
                AddMonthlyScheduleSafely safely = new AddMonthlyScheduleSafely(AddMonthlySchedule);
                this.Invoke(safely, schedule);
                return;
            }

            try
            {
                this.listViewMonthly.BeginUpdate();
                ListViewItem item = new ListViewItem();
                item.Tag = schedule;
                item.Text = schedule.SystemName;
                item.SubItems.Add(schedule.ControllerName);
                item.SubItems.Add(schedule.LastRunTime.ToString("ddd, MMM-d @h:mm tt")); ;
                item.SubItems.Add(schedule.NextRunTime.ToString("ddd, MMM-d @h:mm tt"));
                if (schedule.RunOnLastDay == true)
                {
                    item.SubItems.Add("Last day of month");
                }
                else
                {
                    item.SubItems.Add("Day " + schedule.DayOfMonthToRun + " of every month");
                }

                bool newItem = true;
                for (int t = 0; t < listViewMonthly.Items.Count; t++)
                {
                    Monthly tmpSchedule = (Monthly)listViewMonthly.Items[t].Tag;
                    if (tmpSchedule.AutoPollID == schedule.AutoPollID)
                    {
                        listViewMonthly.Items[t] = item;
                        newItem = false;
                    }
                }
                if (newItem)
                {
                    this.listViewMonthly.Items.Add(item);
                }
                this.listViewMonthly.EndUpdate();
            }
            catch (Exception e)
            {
                MessageBox.Show("Exception Error in AutoPolling.Forms.Manager.AddMonthlySchedule()!\r\n\r\nInner Exception: " + e.InnerException + "\r\n\r\nMessage: " + e.Message + "\r\n\r\nSource: " + e.Source + "\r\n\r\nStackTrace: " + e.StackTrace);
            }
        }

        /// <summary>
        /// Adds or updates the queue view only. Callers that also need the engine's queue changed
        /// call autoPoll.AddScheduleToQueue themselves first. The Due column is computed when the
        /// row is built and then refreshed by timerDueIn. Inactive schedules are drawn grey.
        /// </summary>
        private void AddScheduleToQueue(Schedule schedule)
        {
            if (this.listViewQueue.InvokeRequired)
            {
                AddScheduleScheduleSafely safely = new AddScheduleScheduleSafely(AddScheduleToQueue);
                this.Invoke(safely, schedule);
                return;
            }

            try
            {
                this.listViewQueue.BeginUpdate();
                string type = string.Empty;
                // The label is chosen by exact runtime type, so a schedule whose class derives
                // from one of these types still falls through to "Unknown".
                if (schedule.GetType() == typeof(Hourly))
                {
                    type = "Hourly Data";
                }
                else if (schedule.GetType() == typeof(Daily))
                {
                    type = "Daily Data";
                }
                else if (schedule.GetType() == typeof(Minutely))
                {
                    type = "Minutely Alarms";
                }
                else if (schedule.GetType() == typeof(Monthly))
                {
                    type = "Monthly Data";
                }
                else if (schedule.GetType() == typeof(Weekly))
                {
                    type = "Weekly Data";
                }
                else
                {
                    type = "Unknown";
                }
                ListViewItem item = new ListViewItem();
                item.Text = schedule.SystemName;
                item.SubItems.Add(schedule.ControllerName);
                item.SubItems.Add(ConvertNextRunTimeToString(schedule.NextRunTime));
                item.SubItems.Add(type);
                item.Tag = schedule;
                if (schedule.Active)
                {
                    item.ForeColor = Color.Black;
                }
                else
                {
                    item.ForeColor = Color.Gray;
                }

                bool newItem = true;
                for (int t = 0; t < listViewQueue.Items.Count; t++)
                {
                    Schedule tmpSchedule = (Schedule)listViewQueue.Items[t].Tag;
                    if (tmpSchedule.AutoPollID == schedule.AutoPollID)
                    {
                        listViewQueue.Items[t] = item;
                        newItem = false;
                    }
                }
                if (newItem)
                {
                    this.listViewQueue.Items.Add(item);
                }
                this.listViewQueue.EndUpdate();
            }
            catch (Exception e)
            {
                MessageBox.Show("Exception Error in AutoPolling.Forms.Manager.AddScheduleToQueue()!\r\n\r\nInner Exception: " + e.InnerException + "\r\n\r\nMessage: " + e.Message + "\r\n\r\nSource: " + e.Source + "\r\n\r\nStackTrace: " + e.StackTrace);
            }
        }

        /// <summary>
        /// Turns the gap between now and the next run into text, rounding each unit up. Next run 90
        /// seconds away: TotalMinutes is −1.5, minutesDiff is 2, giving "2 minutes". 30 seconds
        /// away gives "1 minute". 61 minutes away fails the under-60 test, and hoursDiff rounds
        /// 1.02 up to 2, giving "2 hours". Exactly 60 minutes away gives "1 hour". 25 hours away
        /// gives daysDiff 2, "2 days".
        /// </summary>
        private string ConvertNextRunTimeToString(DateTime nextRunTime)
        {
            DateTime currentTime = System.DateTime.Now;
            // Now minus next run: negative means the run is still ahead, positive means it is
            // overdue.
            TimeSpan diffTimeSpan = currentTime.Subtract(nextRunTime);
            // All three units are computed up front from the same span, and the branches below
            // pick the first unit whose value stays under its limit.
            double minutesDiff = Math.Ceiling(Math.Abs(diffTimeSpan.TotalMinutes));
            double hoursDiff = Math.Ceiling(Math.Abs(diffTimeSpan.TotalHours));
            double daysDiff = Math.Ceiling(Math.Abs(diffTimeSpan.TotalDays));
            string nextRunTimeString;

            // next run time is in the future
            if (diffTimeSpan.TotalMinutes < 0)
            {
                if (minutesDiff < 60)
                {
                    if (minutesDiff < 2)
                    {
                        nextRunTimeString = minutesDiff + " minute";
                    }
                    else
                    {
                        nextRunTimeString = minutesDiff + " minutes";
                    }
                }
                else if (hoursDiff < 24)
                {
                    if (hoursDiff < 2)
                    {
                        nextRunTimeString = hoursDiff + " hour";
                    }
                    else
                    {
                        nextRunTimeString = hoursDiff + " hours";
                    }
                }
                else
                {
                    if (daysDiff < 2)
                    {
                        nextRunTimeString = daysDiff + " day";
                    }
                    else
                    {
                        nextRunTimeString = daysDiff + " days";
                    }
                }
            }
            // next run time has already passed
            else if (diffTimeSpan.TotalMinutes > 0)
            {
                // Overdue spans use the same 60-minute and 24-hour cut-offs. Only the minutes form
                // has a singular, so 30 minutes late gives "30 minutes overdue" and 90 minutes
                // late gives "2 hours overdue".
                if (minutesDiff < 60)
                {
                    if (minutesDiff < 2)
                    {
                        nextRunTimeString = minutesDiff + " minute overdue";
                    }
                    else
                    {
                        nextRunTimeString = minutesDiff + " minutes overdue";
                    }
                }
                else if (hoursDiff < 24)
                {
                    if (hoursDiff < 2)
                    {
                        nextRunTimeString = hoursDiff + " hours overdue";
                    }
                    else
                    {
                        nextRunTimeString = hoursDiff + " hours overdue";
                    }
                }
                else
                {
                    if (daysDiff < 2)
                    {
                        nextRunTimeString = daysDiff + " days overdue";
                    }
                    else
                    {
                        nextRunTimeString = daysDiff + " days overdue";
                    }
                }
            }
            // next run time is equals to current time
            else
            {
                // Reached only when the span is exactly zero ticks, which in practice means the
                // next run time was set from DateTime.Now within the same clock tick.
                nextRunTimeString = "Now";
            }
            return nextRunTimeString;
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// Public hook for other code after it changes schedules. It has the engine reload, then
        /// redraws every list from the engine's collections.
        /// </summary>
        public void AutoPollUpdated()
        {
            autoPoll.Refresh();
            SyncWithMasterLists();
        }
        

        /// <summary>
        /// OnClosing uses this form without a null check. OpenSeldatix and the Hide Seldatix
        /// button do check for null.
        /// </summary>
        public void SetParentForm(SeldatixForm parentForm)
        {
            // Linking the main window also marks AutoPoll as running there. OnClosing sets the
            // flag back to false or true depending on the user's answer.
            seldatixForm = parentForm;
            seldatixForm.AutoPollIsRunning = true;
        }
        #endregion

        #region Forms Event Handlers && Handler Methods
        /// <summary>
        /// Switches both the main and tray menus to the running state: Stop on, Start off, green
        /// status icon. Unlike the schedule handlers, it writes to controls directly without
        /// Invoke.
        /// </summary>
        private void autoPoll_Started(object sender, EventArgs e)
        {
            this.menuItemMainStop.Enabled = true;
            this.menuItemMainStart.Enabled = false;
            this.menuItemStart.Enabled = false;
            this.menuItemStop.Enabled = true;
            this.statusBarPanelStarted.Text = "Started";
            this.statusBarPanelStarted.ToolTipText = "AutoPoll has started";
            this.statusBarPanelStarted.Icon = Torlelio.Seldatix.Properties.Resources.button_green_16x16;
        }

        /// <summary>
        /// Mirror of autoPoll_Started: Start on, Stop off, red status icon.
        /// </summary>
        private void autoPoll_Stopped(object sender, EventArgs e)
        {
            this.menuItemMainStop.Enabled = false;
            this.menuItemMainStart.Enabled = true;
            this.menuItemStart.Enabled = true;
            this.menuItemStop.Enabled = false;
            this.statusBarPanelStarted.Text = "Stopped";
            this.statusBarPanelStarted.ToolTipText = "AutoPoll has been stopped";
            this.statusBarPanelStarted.Icon = Torlelio.Seldatix.Properties.Resources.button_red_16x16;
        }

        /// <summary>
        /// Close goes through OnClosing, which asks for confirmation and may cancel.
        /// </summary>
        private void menuItemMainExit_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Opens one non-modal info window per selected row. The queue's context menu disables this
        /// item while more than one row is selected.
        /// </summary>
        private void menuItemQueueViewInfo_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem item in listViewQueue.SelectedItems)
            {
                this.OpenScheduleInfo((AutoPolling.Schedules.Schedule)item.Tag);
            }
        }

        /// <summary>
        /// Active is set on the shared Schedule object, so the change reaches the engine's copy.
        /// ChangeForeColorOfListViewItem then greys that schedule in every list that shows it.
        /// </summary>
        private void menuItemQueueDisable_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem item in listViewQueue.SelectedItems)
            {
                ((AutoPolling.Schedules.Schedule)item.Tag).Active = false;
                ChangeForeColorOfListViewItem((AutoPolling.Schedules.Schedule)item.Tag);
            }            
        }

        /// <summary>
        /// Same as Disable, with Active set to true, so matching rows turn black.
        /// </summary>
        private void menuItemQueueEnable_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem item in listViewQueue.SelectedItems)
            {
                ((AutoPolling.Schedules.Schedule)item.Tag).Active = true;
                ChangeForeColorOfListViewItem((AutoPolling.Schedules.Schedule)item.Tag);
            }       
        }

        /// <summary>
        /// Remove and Properties are enabled only when exactly one row is selected, and Properties
        /// is turned off for more than one. Nothing is reset for zero selections, so the items keep
        /// whatever state the previous popup left.
        /// </summary>
        private void contextMenuQueue_Popup(object sender, EventArgs e)
        {
            if (listViewQueue.SelectedItems.Count > 1)
            {
                this.menuItemQueueViewInfo.Enabled = false;
            }
            if (listViewQueue.SelectedItems.Count == 1)
            {
                this.menuItemQueueRemove.Enabled = true;
                this.menuItemQueueViewInfo.Enabled = true;
            }
        }

        /// <summary>
        /// Runs on whatever thread raised the event. Invoke blocks that thread until the UI handler
        /// finishes. A result without a schedule cannot be matched to a row, so a full sync is done
        /// instead. If showing the result throws, a message names the controller when it is known,
        /// and a full sync follows.
        /// </summary>
        private void autoPoll_ScheduleExecuted(Result result, EventArgs e)
        {
            // Invoke throws without a window handle, which is the case before the window is first
            // created and after it is destroyed, so events from those periods are dropped here;
            // Manager_Load lists what AutoPoll did before the window was first created.
            if (this.IsHandleCreated)
            {
                try
                {
                    if (result != null && result.Schedule != null)
                    {
                        ScheduleExecutedHandler handler = new ScheduleExecutedHandler(HandleScheduleExecutedSafely);
                        this.Invoke(handler, result);
                    }
                    else
                    {
                        ScheduleExecutedExceptionHandler safely = new ScheduleExecutedExceptionHandler(SyncWithMasterLists);
                        this.Invoke(safely);
                    }
                }
                catch
                {
                    MessageBox.Show("Exception Caught in AutoPolling.Forms.Manager.autoPoll_ScheduleExecuted.\r\nResult Object Info:\r\nController Name:" + (result != null && result.Schedule != null ? result.Schedule.ControllerName : ""));
                    ScheduleExecutedExceptionHandler safely = new ScheduleExecutedExceptionHandler(SyncWithMasterLists);
                    this.Invoke(safely);
                }
            }
        }

        /// <summary>
        /// Must run on the UI thread. The status bar goes back to Waiting only when no queued
        /// schedule is still busy, so overlapping runs keep the busy state. The result and its
        /// alarms are then added, the queue row is marked, and the schedule lists are refreshed so
        /// the Last and Next Runtime columns show the engine's new times.
        /// </summary>
        private void HandleScheduleExecutedSafely(Result result)
        {
            bool updateStatus = false;
            for (int t = 0; t < listViewQueue.Items.Count; t++)
            {
                Torlelio.Seldatix.AutoPolling.Schedules.Schedule schedule = (AutoPolling.Schedules.Schedule)listViewQueue.Items[t].Tag;
                if (schedule.IsBusy == true)
                {
                    updateStatus = true;
                    break;
                }
            }
            if (updateStatus == false)
            {
                this.statusBarPanelExecute.Text = "Waiting";
                this.statusBarPanelExecute.ToolTipText = "AutoPoll is waiting to run a schedule";
                this.statusBarPanelExecute.Icon = Torlelio.Seldatix.Properties.Resources.button_yellow_16x16;   
            }
            AddResult(result);
            AddAlarms(result);

            AutoPolling.Schedules.Schedule tmpSchedule = result.Schedule;

            for (int t = 0; t < listViewQueue.Items.Count; t++)
            {
                AutoPolling.Schedules.Schedule sched = (AutoPolling.Schedules.Schedule)listViewQueue.Items[t].Tag;
                if (tmpSchedule.AutoPollID == sched.AutoPollID)
                {
                    // Clears the light-blue background set by HandleScheduleExecutingSafely and
                    // marks the row finished.
                    listViewQueue.Items[t].BackColor = Color.FromArgb(255, 255, 255);
                    listViewQueue.Items[t].SubItems[2].Text = "Executed";
                }
            }
            DateTime nextRunTime = result.Schedule.NextRunTime;
            // Only the calendar date is compared. A daily schedule run late in the evening whose
            // next run falls tomorrow leaves the queue view. A minutely schedule whose next run is
            // later today stays, and its row is rebuilt with a fresh due time.
            if (nextRunTime.Date > System.DateTime.Now.Date)
            {
                RemoveFromQueue(result.Schedule);
            }
            else
            {
                AddScheduleToQueue(result.Schedule);
            }
            // Results and queue were just updated row by row, so only the schedule lists are
            // refreshed here.
            SyncWithMasterLists(true);
        }
        
        private void menuItemQueueRemove_Click(object sender, EventArgs e)
        {
            // Walks the selection from last to first, removing each schedule from both the
            // engine's queue and the view.
            for (int t = listViewQueue.SelectedItems.Count - 1; t >= 0; t--)
            {
                AutoPolling.Schedules.Schedule schedule = (AutoPolling.Schedules.Schedule)listViewQueue.SelectedItems[t].Tag;
                autoPoll.Queue.Remove(schedule);
                RemoveFromQueue(schedule);                
            }
        }

        /// <summary>
        /// Touches the view only. Every row with the schedule's ID is removed, and t-- re-checks
        /// the row that moves into the freed index.
        /// </summary>
        private void RemoveFromQueue(AutoPolling.Schedules.Schedule schedule)
        {
            for (int t = 0; t < listViewQueue.Items.Count; t++)
            {
                AutoPolling.Schedules.Schedule tmpSchedule = (AutoPolling.Schedules.Schedule)listViewQueue.Items[t].Tag;
                if (schedule.AutoPollID == tmpSchedule.AutoPollID)
                {
                    listViewQueue.Items.RemoveAt(t);
                    t--;
                }
            }                
        }

        /// <summary>
        /// Dropped without a window handle, as explained in autoPoll_ScheduleExecuted, and also
        /// when no schedule is given. Otherwise the UI work is marshalled with Invoke, and a
        /// failure is reported in a message box.
        /// </summary>
        private void autoPoll_ScheduleExecuting(Torlelio.Seldatix.AutoPolling.Schedules.Schedule schedule, EventArgs e)
        {
            if (this.IsHandleCreated)
            {
                if (schedule != null)
                {
                    try
                    {
                        ScheduleExecutingHandler handler = new ScheduleExecutingHandler(HandleScheduleExecutingSafely);
                        this.Invoke(handler, schedule);
                    }
                    catch (Exception exceptionMsg)
                    {
                        MessageBox.Show("Exception Error in AutoPolling.Forms.Manager.autoPoll_ScheduleExecuting()!\r\n\r\nInner Exception: " + exceptionMsg.InnerException + "\r\n\r\nMessage: " + exceptionMsg.Message + "\r\n\r\nSource: " + exceptionMsg.Source + "\r\n\r\nStackTrace: " + exceptionMsg.StackTrace);
                    }
                }
            }
        }

        /// <summary>
        /// Shows the running controller in the status bar and highlights its queue row. The blue
        /// icon is set only when the schedule actually has a row in the queue view. timerDueIn
        /// skips busy rows, so "Executing" stays until the result arrives.
        /// </summary>
        private void HandleScheduleExecutingSafely(Torlelio.Seldatix.AutoPolling.Schedules.Schedule schedule)
        {
            try
            {
                this.statusBarPanelExecute.Text = "Executing " + schedule.ControllerName;
                this.statusBarPanelExecute.ToolTipText = "AutoPoll is running a schedule right now";

                for (int t = 0; t < listViewQueue.Items.Count; t++)
                {
                    AutoPolling.Schedules.Schedule sched = (AutoPolling.Schedules.Schedule)listViewQueue.Items[t].Tag;
                    if (schedule.AutoPollID == sched.AutoPollID)
                    {
                        listViewQueue.Items[t].BackColor = Color.FromArgb(224, 236, 255);
                        listViewQueue.Items[t].SubItems[2].Text = "Executing";
                        this.statusBarPanelExecute.Icon = Torlelio.Seldatix.Properties.Resources.button_blu_16x16; 
                    }
                }
            }
            catch (Exception exceptionMsg)
            {
                MessageBox.Show("Exception Error in AutoPolling.Forms.Manager.AddScheduleToQueue()!\r\n\r\nInner Exception: " + exceptionMsg.InnerException + "\r\n\r\nMessage: " + exceptionMsg.Message + "\r\n\r\nSource: " + exceptionMsg.Source + "\r\n\r\nStackTrace: " + exceptionMsg.StackTrace);
            }
        }

        /// <summary>
        /// Only menu items are wired to this handler, since the cast assumes one. Main-menu and
        /// tray items for the same view are paired in each test. Schedule-type items first switch
        /// to the Schedules tab, then pick the sub-tab, so the choice is visible even from another
        /// tab.
        /// </summary>
        private void SelectTab(object sender, EventArgs e)
        {
            System.Windows.Forms.MenuItem clickSender = (System.Windows.Forms.MenuItem)sender;            

            if (clickSender == this.menuItemMainQueue || clickSender == this.menuItemQueue)
            {
                tabControlAutoPoll.SelectedIndex = (int)SelectTabHelper.Queue;
            }
            else if(clickSender == this.menuItemMainAlarms || clickSender == this.menuItemAlarms)
            {
                tabControlAutoPoll.SelectedIndex = (int)SelectTabHelper.Alarms;
            }
            else if(clickSender == this.menuItemMainHistory || clickSender == this.menuItemHistory)
            {
                tabControlAutoPoll.SelectedIndex = (int)SelectTabHelper.History;
            }
            else if(clickSender == this.menuItemMainSchedules || clickSender == this.menuItemSchedules)
            {
                tabControlAutoPoll.SelectedIndex = (int)SelectTabHelper.Schedules;
            }
            else if (clickSender == this.menuItemSchedHourly || clickSender == this.menuItemHourly)
            {
                tabControlAutoPoll.SelectedIndex = (int)SelectTabHelper.Schedules;
                tabControlSchedules.SelectedIndex = (int)SelectScheduleTabHelper.Hourly;
            }
            else if(clickSender == this.menuItemSchedDaily || clickSender == this.menuItemDaily)
            {
                tabControlAutoPoll.SelectedIndex = (int)SelectTabHelper.Schedules;
                tabControlSchedules.SelectedIndex = (int)SelectScheduleTabHelper.Daily;
            }
            else if(clickSender == this.menuItemSchedWeekly || clickSender == this.menuItemWeekly)
            {
                tabControlAutoPoll.SelectedIndex = (int)SelectTabHelper.Schedules;
                tabControlSchedules.SelectedIndex = (int)SelectScheduleTabHelper.Weekly;
            }
            else if(clickSender == this.menuItemSchedMonthly || clickSender == this.menuItemMonthly)
            {
                tabControlAutoPoll.SelectedIndex = (int)SelectTabHelper.Schedules;
                tabControlSchedules.SelectedIndex = (int)SelectScheduleTabHelper.Monthly;
            }
            else if(clickSender == this.menuItemSchedMinutely || clickSender == this.menuItemMinutely)
            {
                tabControlAutoPoll.SelectedIndex = (int)SelectTabHelper.Schedules;
                tabControlSchedules.SelectedIndex = (int)SelectScheduleTabHelper.Minutely;
            }
        }

        /// <summary>
        /// Dispatches on the sub-tab index, which must match SelectScheduleTabHelper. For each
        /// selected row the schedule is queued in the engine first, then shown in the queue view.
        /// </summary>
        private void menuItemSchedAddToQueue_Click(object sender, EventArgs e)
        {
            switch (this.tabControlSchedules.SelectedIndex)
            {
                case (int)SelectScheduleTabHelper.Hourly:
                    for (int t = 0; t < listViewHourly.SelectedItems.Count; t++)
                    {
                        Schedule schedule = (Schedule)listViewHourly.SelectedItems[t].Tag;
                        autoPoll.AddScheduleToQueue(schedule);
                        AddScheduleToQueue(schedule);
                    }
                    break;
                case (int)SelectScheduleTabHelper.Daily:
                    for (int t = 0; t < listViewDaily.SelectedItems.Count; t++)
                    {
                        Schedule schedule = (Schedule)listViewDaily.SelectedItems[t].Tag;
                        autoPoll.AddScheduleToQueue(schedule);
                        AddScheduleToQueue(schedule);
                    }
                    break;
                case (int)SelectScheduleTabHelper.Weekly:
                    for (int t = 0; t < listViewWeekly.SelectedItems.Count; t++)
                    {
                        Schedule schedule = (Schedule)listViewWeekly.SelectedItems[t].Tag;
                        autoPoll.AddScheduleToQueue(schedule);
                        AddScheduleToQueue(schedule);
                    }
                    break;
                case (int)SelectScheduleTabHelper.Monthly:
                    for (int t = 0; t < listViewMonthly.SelectedItems.Count; t++)
                    {
                        Schedule schedule = (Schedule)listViewMonthly.SelectedItems[t].Tag;
                        autoPoll.AddScheduleToQueue(schedule);
                        AddScheduleToQueue(schedule);
                    }
                    break;
                case (int)SelectScheduleTabHelper.Minutely:
                    for (int t = 0; t < listViewMinutely.SelectedItems.Count; t++)
                    {
                        Schedule schedule = (Schedule)listViewMinutely.SelectedItems[t].Tag;
                        autoPoll.AddScheduleToQueue(schedule);
                        AddScheduleToQueue(schedule);
                    }
                    break;
            }
        }

        /// <summary>
        /// Fires every second once Manager_Load starts the timer, and writes the time of day into
        /// the first status panel.
        /// </summary>
        private void timerClockDisplay_Tick(object sender, EventArgs e)
        {
            this.statusBarPanelClock.Text = DateTime.Now.ToString("h:mm:ss tt");
        }

        /// <summary>
        /// Starts the clock timer (timerDueIn is enabled in the designer) and brings the lists up to
        /// what AutoPoll did before the window had a handle.
        /// </summary>
        private void Manager_Load(object sender, EventArgs e)
        {
            this.timerClockDisplay.Start();
            this.SyncWithMasterLists();
        }

        /// <summary>
        /// Brings the window back from the tray. Setting TopMost briefly lifts it above other
        /// windows, and resetting it leaves the form in front without pinning it there.
        /// </summary>
        private void notifyIcon1_Click(object sender, EventArgs e)
        {
            this.TopMost = true;
            this.WindowState = FormWindowState.Normal;
            this.Show();
            this.TopMost = false;
        }

        /// <summary>
        /// The form does not appear in the taskbar, so the tray icon's click and menu are the way
        /// back after hiding.
        /// </summary>
        private void menuItemMinimize_Click(object sender, EventArgs e)
        {
            this.Hide();
        }

        /// <summary>
        /// Sets Active on every selected schedule in the visible sub-tab, chosen by index through
        /// SelectScheduleTabHelper, and recolours that schedule everywhere it is listed.
        /// </summary>
        private void menuItemSchedEnable_Click(object sender, EventArgs e)
        {
            switch (tabControlSchedules.SelectedIndex)
            {
                case (int)SelectScheduleTabHelper.Hourly:
                    foreach (ListViewItem item in listViewHourly.SelectedItems)
                    {
                        ((AutoPolling.Schedules.Schedule)item.Tag).Active = true;
                        ChangeForeColorOfListViewItem((AutoPolling.Schedules.Schedule)item.Tag);
                    }       
                    break;
                case (int)SelectScheduleTabHelper.Daily:
                    foreach (ListViewItem item in listViewDaily.SelectedItems)
                    {
                        ((AutoPolling.Schedules.Schedule)item.Tag).Active = true;
                        ChangeForeColorOfListViewItem((AutoPolling.Schedules.Schedule)item.Tag);
                    }                   
                    break;
                case (int)SelectScheduleTabHelper.Weekly:
                    foreach (ListViewItem item in listViewWeekly.SelectedItems)
                    {
                        ((AutoPolling.Schedules.Schedule)item.Tag).Active = true;
                        ChangeForeColorOfListViewItem((AutoPolling.Schedules.Schedule)item.Tag);
                    }                    
                    break;
                case (int)SelectScheduleTabHelper.Monthly:
                    foreach (ListViewItem item in listViewMonthly.SelectedItems)
                    {
                        ((AutoPolling.Schedules.Schedule)item.Tag).Active = true;
                        ChangeForeColorOfListViewItem((AutoPolling.Schedules.Schedule)item.Tag);
                    }                    
                    break;
                case (int)SelectScheduleTabHelper.Minutely:
                    foreach (ListViewItem item in listViewMinutely.SelectedItems)
                    {
                        ((AutoPolling.Schedules.Schedule)item.Tag).Active = true;
                        ChangeForeColorOfListViewItem((AutoPolling.Schedules.Schedule)item.Tag);
                    }                    
                    break;
            }
        }

        /// <summary>
        /// Same dispatch as menuItemSchedEnable_Click, with Active set to false, so the rows are
        /// greyed.
        /// </summary>
        private void menuItemSchedDisable_Click(object sender, EventArgs e)
        {
            switch (tabControlSchedules.SelectedIndex)
            {
                case (int)SelectScheduleTabHelper.Hourly:
                    foreach (ListViewItem item in listViewHourly.SelectedItems)
                    {
                        ((AutoPolling.Schedules.Schedule)item.Tag).Active = false;
                        ChangeForeColorOfListViewItem((AutoPolling.Schedules.Schedule)item.Tag);
                    }                   
                    break;
                case (int)SelectScheduleTabHelper.Daily:
                    foreach (ListViewItem item in listViewDaily.SelectedItems)
                    {
                        ((AutoPolling.Schedules.Schedule)item.Tag).Active = false;
                        ChangeForeColorOfListViewItem((AutoPolling.Schedules.Schedule)item.Tag);
                    }                    
                    break;
                case (int)SelectScheduleTabHelper.Weekly:
                    foreach (ListViewItem item in listViewWeekly.SelectedItems)
                    {
                        ((AutoPolling.Schedules.Schedule)item.Tag).Active = false;
                        ChangeForeColorOfListViewItem((AutoPolling.Schedules.Schedule)item.Tag);
                    }                   
                    break;
                case (int)SelectScheduleTabHelper.Monthly:
                    foreach (ListViewItem item in listViewMonthly.SelectedItems)
                    {
                        ((AutoPolling.Schedules.Schedule)item.Tag).Active = false;
                        ChangeForeColorOfListViewItem((AutoPolling.Schedules.Schedule)item.Tag);
                    }                    
                    break;
                case (int)SelectScheduleTabHelper.Minutely:
                    foreach (ListViewItem item in listViewMinutely.SelectedItems)
                    {
                        ((AutoPolling.Schedules.Schedule)item.Tag).Active = false;
                        ChangeForeColorOfListViewItem((AutoPolling.Schedules.Schedule)item.Tag);
                    }                   
                    break;
            }            
        }

        /// <summary>
        /// Each call opens a new non-modal window titled with system and controller, so selecting
        /// several rows opens several windows.
        /// </summary>
        private void OpenScheduleInfo(AutoPolling.Schedules.Schedule schedule)
        {
            AutoPolling.Forms.ScheduleInfo showInfo = new AutoPolling.Forms.ScheduleInfo(schedule);
            showInfo.Text = schedule.SystemName + ":" + schedule.ControllerName + " Schedule Info";
            showInfo.Show();
        }

        /// <summary>
        /// Dispatches by the selected page's Name.
        /// </summary>
        private void menuItemSchedProperties_Click(object sender, EventArgs e)
        {
            // Unlike the Add, Enable and Disable handlers, this one compares page names, so it
            // does not depend on the sub-tab order.
            if (this.tabControlSchedules.SelectedTab.Name == this.tabPageHourly.Name)
            {
                foreach (ListViewItem item in listViewHourly.SelectedItems)
                {
                    this.OpenScheduleInfo((Torlelio.Seldatix.AutoPolling.Schedules.Schedule)item.Tag);
                }
            }
            else if (this.tabControlSchedules.SelectedTab.Name == this.tabPageDaily.Name)
            {
                foreach (ListViewItem item in listViewDaily.SelectedItems)
                {
                    this.OpenScheduleInfo((Torlelio.Seldatix.AutoPolling.Schedules.Schedule)item.Tag);
                }
            }
            else if (this.tabControlSchedules.SelectedTab.Name == this.tabPageMonthly.Name)
            {
                foreach (ListViewItem item in listViewMonthly.SelectedItems)
                {
                    this.OpenScheduleInfo((Torlelio.Seldatix.AutoPolling.Schedules.Schedule)item.Tag);
                }
            }
            else if (this.tabControlSchedules.SelectedTab.Name == this.tabPageWeekly.Name)
            {                
                foreach (ListViewItem item in listViewWeekly.SelectedItems)
                {
                    this.OpenScheduleInfo((Torlelio.Seldatix.AutoPolling.Schedules.Schedule)item.Tag);
                }
            }
            else if (this.tabControlSchedules.SelectedTab.Name == this.tabPageMinutely.Name)
            {                
                foreach (ListViewItem item in listViewMinutely.SelectedItems)
                {
                    this.OpenScheduleInfo((Torlelio.Seldatix.AutoPolling.Schedules.Schedule)item.Tag);
                }
            }
        }

        /// <summary>
        /// Every 60 seconds the Due column is recomputed for idle rows. Between ticks the text can
        /// lag by up to a minute, which the minute-level rounding of ConvertNextRunTimeToString
        /// already allows for.
        /// </summary>
        private void timerDueIn_Tick(object sender, EventArgs e)
        {
            foreach (ListViewItem item in listViewQueue.Items)
            {
                Schedule schedule = (Schedule)item.Tag;
                if (schedule.IsBusy == false)
                {
                    item.SubItems[2].Text = ConvertNextRunTimeToString(schedule.NextRunTime);
                }
            }
        }

        /// <summary>
        /// Removes rows from the alarms view only. The Result objects and the engine are untouched.
        /// </summary>
        private void menuItemAlarmsRemove_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem item in listViewAlarms.SelectedItems)
            {
                listViewAlarms.Items.Remove(item);
            }            
        }

        private void menuItemAlarmsRemoveAll_Click(object sender, EventArgs e)
        {
            listViewAlarms.Items.Clear();            
        }

        /// <summary>
        /// Sets the next run to the current time and re-activates the schedule, then rebuilds its
        /// queue row. The row is built a moment later, so it reads "Now" within the same clock tick
        /// and otherwise rounds up to "1 minute overdue".
        /// </summary>
        private void menuItemRunNow_Click(object sender, EventArgs e)
        {
            foreach(ListViewItem item in listViewQueue.SelectedItems)
            {
                Schedule schedule = (Schedule)item.Tag;
                schedule.NextRunTime = DateTime.Now;
                schedule.Active = true;
                AddScheduleToQueue(schedule);
            }
        }

        /// <summary>
        /// Adds the schedule to autoPoll's queue and its row to the queue view.
        /// </summary>
        private void menuItemResultsAddToQueue_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem item in listViewResults.SelectedItems)
            {
                // The row's Tag is a Result, so its Schedule is what gets queued.
                autoPoll.AddScheduleToQueue(((Result)item.Tag).Schedule);
                AddScheduleToQueue(((Result)item.Tag).Schedule);
            }
        }

        /// <summary>
        /// Enables the schedule behind each selected result and recolours it in all lists.
        /// </summary>
        private void menuItemResultsEnable_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem item in listViewResults.SelectedItems)
            {
                ((Result)item.Tag).Schedule.Active = true;
                ChangeForeColorOfListViewItem((((Result)item.Tag).Schedule));
            }            
        }

        /// <summary>
        /// Disables the schedule behind each selected result and greys it in all lists.
        /// </summary>
        private void menuItemResultsDisable_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem item in listViewResults.SelectedItems)
            {
                ((Result)item.Tag).Schedule.Active = false;
                ChangeForeColorOfListViewItem(((Result)item.Tag).Schedule);
            }      
        }

        /// <summary>
        /// Opens schedule info for the schedule behind each selected result.
        /// </summary>
        private void menuItemResultsProperties_Click(object sender, EventArgs e)
        {
            foreach (ListViewItem item in listViewResults.SelectedItems)
            {
                this.OpenScheduleInfo(((Result)item.Tag).Schedule);
            }
        }

        /// <summary>
        /// Recolours matching rows in the schedule, queue and results lists: black when active,
        /// grey when not. When the schedule is active, each loop stops at its first match;
        /// otherwise it greys every match.
        /// </summary>
        private void ChangeForeColorOfListViewItem(Schedule schedule)
        {
              // The hourly and minutely lists are recoloured in every matching row, whether the
              // schedule is active or not.
              foreach (ListView listView in new ListView[] { listViewHourly, listViewMinutely })
              {
                  foreach (ListViewItem listItem in listView.Items)
                  {
                      if (((Schedule)listItem.Tag).AutoPollID == schedule.AutoPollID)
                      {
                          listItem.ForeColor = schedule.Active ? Color.Black : Color.Gray;
                      }
                  }
              }

              // In this loop and the ones after it, an active schedule turns only its first
              // matching row black before the loop stops. An inactive one greys every matching
              // row.
              foreach (ListViewItem listItem in listViewDaily.Items)
                {
                   Schedule sched = (Schedule)listItem.Tag;
                   if (sched.AutoPollID == schedule.AutoPollID)
                   {
                       if (schedule.Active == true)
                       {
                           listItem.ForeColor = Color.Black;
                           break;
                       }
                       listItem.ForeColor = Color.Gray;
                   }
                }
              
                
              foreach (ListViewItem listItem in listViewWeekly.Items)
                {
                    Schedule sched = (Schedule)listItem.Tag;
                    if (sched.AutoPollID == schedule.AutoPollID)
                    {
                        if (schedule.Active == true)
                        {
                            listItem.ForeColor = Color.Black;
                            break;
                        }
                        listItem.ForeColor = Color.Gray;
                    }
                }
              
               foreach (ListViewItem listItem in listViewMonthly.Items)
                {
                    Schedule sched = (Schedule)listItem.Tag;
                    if (sched.AutoPollID == schedule.AutoPollID)
                    {
                        if (schedule.Active == true)
                        {
                            listItem.ForeColor = Color.Black;
                            break;
                        }
                        listItem.ForeColor = Color.Gray;
                    }
                }
              
                foreach (ListViewItem listItem in listViewQueue.Items)
                {
                    Schedule sched = (Schedule)listItem.Tag;
                    if (sched.AutoPollID == schedule.AutoPollID)
                    {
                        if (schedule.Active == true)
                        {
                            listItem.ForeColor = Color.Black;
                            break;
                        }
                        listItem.ForeColor = Color.Gray;
                    }
                }
                // Results rows hold a Result, so they are matched through its Schedule's ID.
                foreach (ListViewItem listItem in listViewResults.Items)
                {
                    Result result = (Result)listItem.Tag;
                    if (result.Schedule.AutoPollID == schedule.AutoPollID)
                    {
                        if (schedule.Active == true)
                        {
                            listItem.ForeColor = Color.Black;
                            break;
                        }
                        listItem.ForeColor = Color.Gray;
                    }
                }
        }

        /// <summary>
        /// The engine changed its collections, so every list is rebuilt. When raised off the UI
        /// thread, this goes through the InvokeRequired branch of SyncWithMasterLists.
        /// </summary>
        private void autoPoll_RefreshOccurred(object sender, EventArgs e)
        {
            SyncWithMasterLists();
        }

        /// <summary>
        /// The window is shown and raised first so that the confirmation appears even when the form
        /// was hidden in the tray. OK stops the engine, clears the flag on the main window and
        /// shows that window before the close goes ahead, which disposes this form. Cancel keeps
        /// the form open. Base is not called, so Closing subscribers are not raised. Any exception
        /// is swallowed, leaving e.Cancel at whatever value it had at that point.
        /// </summary>
        protected override void OnClosing(System.ComponentModel.CancelEventArgs e)
        {
            this.Show();
            this.BringToFront();
            try
            {
                DialogResult result = MessageBox.Show("AutoPoll is about to exit.\r\n\r\nClick OK to stop and close the AutoPoll application.\r\nClick Cancel to keep AutoPoll open.", "AutoPoll", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation);
                if (result == DialogResult.OK)
                {
                    this.Stop();
                    this.seldatixForm.AutoPollIsRunning = false;
                    this.seldatixForm.Show();
					e.Cancel = false;
                }
                else
                {
                    this.seldatixForm.AutoPollIsRunning = true;                    
                    e.Cancel = true;
                }
            }
            catch { ; }
        }
        #endregion

        private void menuItemOpenSeldatix_Click(object sender, EventArgs e)
        {
            OpenSeldatix();
        }

        /// <summary>
        /// Skipped while no main window is linked. After showing the main window, this form is
        /// raised again so it stays in front.
        /// </summary>
        private void OpenSeldatix()
        {
            if (seldatixForm != null)
            {
                seldatixForm.BringToFront();
				seldatixForm.Show();
                this.BringToFront();
            }
        }

        /// <summary>
        /// Dispatches by button position: Start, Stop, Minimize, Open Seldatix, Hide Seldatix, in
        /// the order they are added in InitializeComponent.
        /// </summary>
        private void toolBar1_ButtonClick(object sender, ToolBarButtonClickEventArgs e)
        {            
            // The button's position decides the action, so reordering the buttons in
            // InitializeComponent changes what each one does. Minimize hides the form to the tray,
            // and Hide Seldatix does nothing while no main window is linked.
            switch (toolBar1.Buttons.IndexOf(e.Button))
            {
                case 0:
                    this.toolBarButtonStart.Pushed = true;
                    this.toolBarButtonStop.Pushed = false;
                    this.Start();
                    break;
                case 1:
                    this.toolBarButtonStart.Pushed = false;
                    this.toolBarButtonStop.Pushed = true;
                    this.Stop();
                    break;
                case 2:
                    this.Hide();
                    break;
                case 3:
                    this.OpenSeldatix();
                    break;
                case 4:
                    if (this.seldatixForm != null)
                    {
                        this.seldatixForm.Hide();
                    }
                    break;
            }
        }
    }

    #region Helper Classes
    /// <summary>
    /// Values are tab positions in tabControlAutoPoll, not declaration order. History is the
    /// Results tab at index 1 and Alarms is at 2, matching the order the pages are added.
    /// </summary>
    enum SelectTabHelper : int
    {
        Queue = 0,
        Alarms = 2,
        History = 1,
        Schedules = 3
    };

    /// <summary>
    /// Index of each page in tabControlSchedules, matching the order the pages are added.
    /// Reordering those pages without updating these values sends the schedule menu commands to the
    /// wrong list.
    /// </summary>
    enum SelectScheduleTabHelper : int
    {
        Hourly = 0,
        Daily = 1,
        Weekly = 2,
        Monthly = 3,
        Minutely = 4
    };
    #endregion

    #region Form Delegates
    /// <summary>
    /// Delegate types used with Control.Invoke. Each one matches the signature of the method it
    /// wraps.
    /// </summary>
    delegate void AddDailyScheduleSafely(Daily schedule);
    delegate void AddHourlyScheduleSafely(Hourly schedule);
    delegate void AddMinutelyScheduleSafely(Minutely schedule);
    delegate void AddMonthlyScheduleSafely(Monthly schedule);
    delegate void AddResultSafely(Result result);
    delegate void AddScheduleScheduleSafely(AutoPolling.Schedules.Schedule schedule);
    delegate void AddWeeklyScheduleSafely(Weekly schedule);
    /// <summary>
    /// Parameterless, so it can bind only to the no-argument overload of SyncWithMasterLists, which
    /// is why a marshalled sync is always a full one.
    /// </summary>
    delegate void SyncWithMasterListsSafely();
    delegate void ScheduleExecutedHandler(Result result);
    delegate void ScheduleExecutingHandler(AutoPolling.Schedules.Schedule schedule);
    /// <summary>
    /// Also bound to the parameterless SyncWithMasterLists, for the full resync that follows a
    /// result that cannot be shown row by row.
    /// </summary>
    delegate void ScheduleExecutedExceptionHandler();
    #endregion
}
