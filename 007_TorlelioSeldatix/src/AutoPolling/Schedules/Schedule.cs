/*
 * Defines the data carried by an automatic polling job for one controller. An abstract base holds
 * identity, connection, timing, alarm and data-range settings, and one subclass per recurrence
 * kind adds only its interval fields. Every setter stores its value as given, with no validation.
 * The Recurrence property and the runtime subclass are independent, so nothing here keeps a Daily
 * object's Recurrence at Daily; the debug logger tells kinds apart by exact runtime type instead.
 */
using System;
using System.Collections;

namespace Torlelio.Seldatix.AutoPolling.Schedules
{
     /// <summary>
     /// Declared abstract but has no abstract members; callers create and pass around the concrete
     /// Hourly, Daily, Weekly, Minutely or Monthly object.
     /// </summary>
     public abstract class Schedule
     {
          public Schedule()
          {
          }

          /// <summary>
          /// Values start at 1, so a recurrence field that was never set reads as 0 and matches no
          /// member.
          /// </summary>
          public enum RecurrenceType
          {
               Hourly = 1,
               Daily = 2,
               Weekly = 3,
               Monthly = 4,
               Yearly = 5,
               Minutely = 6
          }

          /// <summary>
          /// Numbered 1 to 5, so as with RecurrenceType an unset field holds 0, which is none of
          /// these.
          /// </summary>
          public enum DataHistoryRange
          {
               All = 1,
               LastFullWeekStartingSunday = 2,
               LastMidnightToNow = 3,
               LastSevenDays = 4,
               Last14Days = 5
          }

          /// <summary>
          /// Members are 1, 2, 3 and 12 (tlkpConnectMethod) and are not marked as flags. An unset
          /// field is 0, which matches none of them and is logged by DebugSchedule as having no
          /// method defined.
          /// </summary>
          public enum ConnectMethod
          {
               Modem = 1,
               Telnet = 0x00000002,
               Serial = 3,
               PPP = 0x0000000C
          }

          /// <summary>
          /// Uses the same 1-based numbering, so a ControllerType that was never set is 0 and names
          /// no controller.
          /// </summary>
          public enum ControllerTypeEnum
          {
               Multiflex = 1,
               SmartSeries = 2,
               Aegis = 3
          }
     
          #region Member Variables
          private int autoPollID;
          private string controllerName;
          private string systemName;
          private int controllerID;
          private int systemID;
          /// <summary>
          /// Every DateTime field here defaults to DateTime.MinValue until assigned, so a schedule
          /// that has never run shows MinValue for LastRunTime and FailedRunTime rather than null.
          /// </summary>
          private DateTime startDate;
          private DateTime nextRunTime;
          private DateTime failedRunTime;
          private DateTime lastRunTime;
          private RecurrenceType recurrence;
          private bool active;
          private bool getDataHistory;
          private bool getAlarms;
          private DataHistoryRange dataRange;
          private string ipAddress;
          private int telnetPort;
          private string password;
          private ConnectMethod connectionMethod;
          /// <summary>
          /// Only stored; nothing in this class increments or resets the count.
          /// </summary>
          private int failedAttempts;
          /// <summary>
          /// Only stored; setting it before a poll and clearing it afterwards is left entirely to
          /// callers.
          /// </summary>
          private bool isBusy;
          private string phoneNumber;
          private int comPort;
          /// <summary>
          /// Unlike the two alarm lists below, this list is not created here, so it is null until a
          /// caller assigns one.
          /// </summary>
          private ArrayList emailNotifyList;
          private bool pollForNewAlarms;
          private bool pollingForAlarmsMode;
          private ControllerTypeEnum controllerType;
          private string diagnosticInfo;
          /// <summary>
          /// Both alarm lists start empty, but their setters accept any reference, including null.
          /// </summary>
          private ArrayList alarmHistory = new ArrayList();
          private ArrayList newAlarms = new ArrayList();
          #endregion

          #region Properties
          public ControllerTypeEnum ControllerType
          {
               get{ return controllerType; }
               set{ this.controllerType = value;}
          }
          public ArrayList AlarmHistory
          {
               get{ return alarmHistory;}
               set{ alarmHistory = value;}
          }
          public ArrayList NewAlarms
          {
               get{ return newAlarms;}
               set{ newAlarms = value;}
          }
          public string DiagnosticInfo
          {
               get{ return diagnosticInfo; }
               set{ this.diagnosticInfo = value;}
          }

          public ArrayList EmailNotifyList
          {
               get{ return emailNotifyList; }
               set{ emailNotifyList = value;}
          }

          public string PhoneNumber
          {
               get{ return phoneNumber; }
               set{ this.phoneNumber = value;}
          }

          /// <summary>
          /// The phone, COM port, IP address and Telnet port are all kept regardless of
          /// ConnectionMethod, and nothing clears the pair that the chosen method does not use.
          /// </summary>
          public int ComPort
          {
               get{ return comPort; }
               set{ this.comPort = value;}
          }

          public bool IsBusy
          {
               get{ return isBusy; }
               set{ this.isBusy = value;}
          }

          public bool PollForNewAlarms
          {
               get{ return pollForNewAlarms; }
               set{ this.pollForNewAlarms = value;}
          }

          /// <summary>
          /// This flag and PollForNewAlarms are separate values, and the class draws no link
          /// between them.
          /// </summary>
          public bool PollingForAlarmsMode
          {
               get{ return pollingForAlarmsMode; }
               set{ this.pollingForAlarmsMode = value;}
          }

          public int FailedAttempts
          {
               get{ return failedAttempts; }
               set{ this.failedAttempts = value;}
          }

          public ConnectMethod ConnectionMethod
          {
               get{ return connectionMethod; }
               set{ this.connectionMethod = value;}
          }

          public string IPAddress
          {
               get{ return ipAddress; }
               set{ this.ipAddress = value;}
          }

          public int TelnetPort
          {
               get{ return telnetPort; }
               set{ this.telnetPort = value;}
          }

          public string Password
          {
               get{ return password; }
               set{ this.password = value;}
          }

          public int AutoPollID
          {
               get{ return autoPollID; }
               set{ this.autoPollID = value;}
          }
          public string ControllerName
          {
               get{ return controllerName; }
               set{ this.controllerName = value;}
          }
          public string SystemName
          {
               get{ return systemName; }
               set{ this.systemName = value;}
          }
          public int ControllerID
          {
               get{ return controllerID; }
               set{ this.controllerID = value;}
          }
		
          public int SystemID
          {
               get{ return systemID; }
               set{ this.systemID = value;}
          }
          public DateTime StartDate
          {
               get{ return startDate; }
               set{ this.startDate = value;}
          }
          public DateTime NextRunTime
          {
               get{ return nextRunTime; }
               set{ this.nextRunTime = value;}
          }
          public DateTime LastRunTime
          {
               get{ return lastRunTime; }
               set{ this.lastRunTime = value;}
          }
          public DateTime FailedRunTime
          {
               get{ return failedRunTime; }
               set{ this.failedRunTime = value;}
          }
          public RecurrenceType Recurrence
          {
               get{ return recurrence; }
               set{ this.recurrence = value;}
          }
          public bool Active
          {
               get{ return active; }
               set{ this.active = value;}
          }
          public bool GetDataHistory
          {
               get{ return getDataHistory; }
               set{ this.getDataHistory = value;}
          }
          public bool GetAlarms
          {
               get{ return getAlarms; }
               set{ this.getAlarms = value;}
          }
          /// <summary>
          /// Kept even when GetDataHistory is false, because the class does not tie the range to
          /// that flag.
          /// </summary>
          public DataHistoryRange DataRange
          {
               get{ return dataRange; }
               set{ this.dataRange = value;}
          }
          #endregion
     }

     public class Hourly: Schedule
     {
          public Hourly()
          {
          }
          /// <summary>
          /// Interval fields in every subclass default to 0 and accept any int, including 0 or
          /// negative numbers, since no range is checked.
          /// </summary>
          private int everyXHours;
		
          public int EveryXHours
          {
               get{ return everyXHours; }
               set{ this.everyXHours = value;}
          }
     }
     public class Daily: Schedule
     {
          public Daily()
          {
          }

          private int everyXDays;
		
          public int EveryXDays
          {
               get{ return everyXDays; }
               set{ this.everyXDays = value;}
          }

     }
     public class Weekly: Schedule
     {
          public Weekly()
          {
          }
          private int everyXWeeks;
          /// <summary>
          /// Each weekday flag is independent and starts false, so a new Weekly selects no days
          /// until at least one flag is set.
          /// </summary>
          private bool runOnSunday;
          private bool runOnMonday;
          private bool runOnTuesday;
          private bool runOnWednesday;
          private bool runOnThursday;
          private bool runOnFriday;
          private bool runOnSaturday;

          public int EveryXWeeks
          {
               get{ return everyXWeeks; }
               set{ this.everyXWeeks = value;}
          }
          public bool RunOnSunday
          {
               get{ return runOnSunday; }
               set{ this.runOnSunday = value;}
          }
          public bool RunOnMonday
          {
               get{ return runOnMonday; }
               set{ this.runOnMonday = value;}
          }
          public bool RunOnTuesday
          {
               get{ return runOnTuesday; }
               set{ this.runOnTuesday = value;}
          }
          public bool RunOnWednesday
          {
               get{ return runOnWednesday; }
               set{ this.runOnWednesday = value;}
          }
          public bool RunOnThursday
          {
               get{ return runOnThursday; }
               set{ this.runOnThursday = value;}
          }
          public bool RunOnFriday
          {
               get{ return runOnFriday; }
               set{ this.runOnFriday = value;}
          }
          public bool RunOnSaturday
          {
               get{ return runOnSaturday; }
               set{ this.runOnSaturday = value;}
          }

     }
     public class Minutely: Schedule
     {
          public Minutely()
          {
          }
          private int everyXMinutes;
          /// <summary>
          /// Kept apart from the inherited AutoPollID, so a Minutely schedule carries two
          /// identifiers.
          /// </summary>
          private int autoPollMinutelyID;

          public int EveryXMinutes
          {
               get{ return everyXMinutes; }
               set{ this.everyXMinutes = value;}
          }
          public int AutoPollMinutelyID
          {
               get{ return autoPollMinutelyID; }
               set{ this.autoPollMinutelyID = value;}
          }
     }
     public class Monthly: Schedule
     {
          public Monthly()
          {
          }

          private int everyXMonths;
          /// <summary>
          /// Not checked against month length or range, and nothing here chooses between it and
          /// RunOnLastDay when both are set.
          /// </summary>
          private int dayOfMonthToRun;
          private bool runOnLastDay;

          public int EveryXMonths
          {
               get{ return everyXMonths; }
               set{ this.everyXMonths = value;}
          }
          public int DayOfMonthToRun
          {
               get{ return dayOfMonthToRun; }
               set{ this.dayOfMonthToRun = value;}
          }
          public bool RunOnLastDay
          {
               get{ return runOnLastDay; }
               set{ this.runOnLastDay = value;}
          }

     }
}
