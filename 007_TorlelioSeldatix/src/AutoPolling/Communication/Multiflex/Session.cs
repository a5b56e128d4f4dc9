#region Using Directives
using System;
using System.Collections;
using System.Data;
using Torlelio.Seldatix.AutoPolling.Schedules;
#endregion

namespace Torlelio.Seldatix.AutoPolling.Communication.Multiflex
{
	using Schedule = Torlelio.Seldatix.AutoPolling.Schedules.Schedule;
	/// <summary>
	/// The AutoPoll tasks of a logged-on Multiflex session, the same over telnet and modem: the
	/// controller echoes each command on the first line of its reply and ends it with "&gt;&gt;".
	/// </summary>
	public abstract class Session
	{
		/// <summary>
		/// Sends one command and returns the reply without its prompt; null when no reply came.
		/// </summary>
		public abstract string SendCommandAndWaitForResponse(string commandString, string waitForResponse);

		/// <summary>
		/// The active alarms (AR); null when they could not be read.
		/// </summary>
		public ArrayList GetAlarms()
		{
			string response = this.SendCommandAndWaitForResponse("AR", "AR");
			return response == null ? null : Parser.ParseARResponse(response);
		}

		/// <summary>
		/// The controller's diagnostic page (AD).
		/// </summary>
		public string GetDiagnosticInfo()
		{
			return this.SendCommandAndWaitForResponse("AD", "AD") ?? string.Empty;
		}

		/// <summary>
		/// Downloads the history of the schedule's range (CL,from,to) and, for a controller
		/// known to the database, imports it. Null when nothing readable came back.
		/// </summary>
		public DataSet GetHistoricalData(Schedule schedule)
		{
			DateTime today = DateTime.Now.Date;
			DateTime start = today;
			DateTime end = today;
			switch (schedule.DataRange)
			{
				case Schedule.DataHistoryRange.All:
					start = new DateTime(1990, 1, 1);
					break;
				case Schedule.DataHistoryRange.LastFullWeekStartingSunday:
					start = today.AddDays(-(int) today.DayOfWeek - 7);
					end = start.AddDays(6);
					break;
				case Schedule.DataHistoryRange.LastSevenDays:
					start = today.AddDays(-7);
					break;
				case Schedule.DataHistoryRange.Last14Days:
					start = today.AddDays(-14);
					break;
			}

			// the end day is included whole
			string command = "CL," + start.ToString("yyyy-MM-dd") + "," + end.AddDays(1).ToString("yyyy-MM-dd");
			string response = this.SendCommandAndWaitForResponse(command, "?xml");
			if (response == null)
				return null;

			DataSet ds = Parser.ConvertHistoricalDataToDataSet(response);
			if (ds != null && schedule.ControllerID > 0)
			{
				Torlelio.Seldatix.Database.MultiflexHistoricalDataProcessor processor = new Torlelio.Seldatix.Database.MultiflexHistoricalDataProcessor();
				processor.ProcessMultiflexHistoryFile(schedule.ControllerID, ds, false);
			}
			return ds;
		}
	}
}
