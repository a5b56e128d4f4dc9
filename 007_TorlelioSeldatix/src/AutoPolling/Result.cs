/*
 * Holds the outcome of one polling attempt for a schedule: which steps succeeded, the alarms
 * collected, any historical data, notes and an ID. All step flags start false and are set one by
 * one by whatever code runs the poll. AllTasksSuccessful is stored on its own and is never
 * computed from the other flags. Alarms are gathered through AddAlarm and RemoveAlarm into a list
 * created with the object.
 */
using System;
using System.Collections;
using System.Data;
using Torlelio.Seldatix.AutoPolling.Schedules;

namespace Torlelio.Seldatix.AutoPolling
{
     using Schedule = Torlelio.Seldatix.AutoPolling.Schedules.Schedule;
     public class Result
     {
          public Result()
          {
          }
          #region Members
          /// <summary>
          /// The schedule this result belongs to; it stays null until a caller assigns it, because
          /// the constructor sets nothing.
          /// </summary>
          private Schedule schedule;
          private DateTime dateOfResult;
          private string notes;
          private bool connectSuccess = false;
          private bool logonSuccess = false;
          private bool downloadDataSuccess = false;
          private bool downloadAlarmsSuccess = false;
          private bool emailNotificationSuccess = false;
          private bool allTasksSuccessful = false;
          private DataSet historicalData;
          /// <summary>
          /// Created with the object, so Alarms is never null, whereas HistoricalData stays null
          /// until assigned.
          /// </summary>
          private ArrayList alarms = new ArrayList();
          private int resultID;
          #endregion
          #region Properties
          public DataSet HistoricalData
          {
               get{return this.historicalData;}
               set{this.historicalData = value;}
          }
          /// <summary>
          /// The property is read-only, but it hands out the live, untyped list, so callers can add
          /// any object or clear it directly and bypass AddAlarm's Alarm-only parameter.
          /// </summary>
          public ArrayList Alarms
          {
               get{return this.alarms;}
          }

          public int ResultID
          {
               get{return this.resultID;}
               set{this.resultID = value;}
          }

          public bool AllTasksSuccessful
          {
               get{return this.allTasksSuccessful;}
               set{this.allTasksSuccessful = value;}
          }
          public Schedule Schedule
          {
               get {return this.schedule;}
               set {this.schedule = value;}
          }

          /// <summary>
          /// Unassigned, this holds DateTime.MinValue rather than null.
          /// </summary>
          public DateTime DateOfResult
          {
               get {return this.dateOfResult;}
               set {this.dateOfResult = value;}
          }
		
          public bool ConnectSuccess
          {
               get {return this.connectSuccess;}
               set {this.connectSuccess = value;}
          }

          public bool LogonSuccess
          {
               get {return this.logonSuccess;}
               set {this.logonSuccess = value;}
          }
          public bool DownloadAlarmsSuccess
          {
               get {return this.downloadAlarmsSuccess;}
               set {this.downloadAlarmsSuccess = value;}
          }
          public bool DownloadDataSuccess
          {
               get {return this.downloadDataSuccess;}
               set {this.downloadDataSuccess = value;}
          }
          public bool EmailNotificationSuccess
          {
               get{return this.emailNotificationSuccess;}
               set{this.emailNotificationSuccess = value;}
          }
          public string Notes
          {
               get{return this.notes;}
               set{this.notes = value;}
          }

          #endregion

          #region Methods

          public void AddAlarm(Alarm alarm)
          {
               this.alarms.Add(alarm);
          }

          /// <summary>
          /// ArrayList.Remove takes out only the first item equal to the argument and does nothing
          /// when none matches.
          /// </summary>
          public void RemoveAlarm(Alarm alarm)
          {
               this.alarms.Remove(alarm);
          }
          #endregion
     }
}
