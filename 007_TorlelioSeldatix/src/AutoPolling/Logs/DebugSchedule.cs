/*
 * Builds a multi-line text block about one polling schedule and appends it to a debug text file.
 * The block covers the time, the controller, the calling method, the caller's notes, the
 * connection method, the phone and IP settings, and the schedule kind. The whole text is assembled
 * in memory and then written with one append. The method returns true when the write succeeds and
 * false when it throws.
 */
using System;
using System.Data.SqlClient;
using Torlelio.Seldatix.AutoPolling.Schedules;

namespace Torlelio.Seldatix.AutoPolling.Logs
{
     using Schedule = Torlelio.Seldatix.AutoPolling.Schedules.Schedule;
     internal class DebugSchedule
     {
          /// <summary>
          /// The schedule must not be null, because its properties are read before the try block
          /// and a null reference would escape instead of giving false. A null notes or
          /// executingMethod is fine, since string concatenation treats null as empty text.
          /// </summary>
          public static bool WriteToLog(Schedule schedule, string notes, string executingMethod)
          {
               // A relative name, so the file is created or appended in the process's current
               // working directory.
               string fileName = "DebugAutoPoll.txt";
               string buffer = string.Empty;
               bool result = true;
			
               buffer = "\r\n**************BEGIN**************\r\n";
               // Uses 12-hour time with no leading zero on the hour, and the single t prints only
               // the first letter of the AM/PM designator.
               buffer = buffer + "Time: " + DateTime.Now.ToString("MMM-dd-yyyy h:mmt") + "\r\n";
               buffer = buffer + "Controller: " + schedule.SystemName + ": " + schedule.ControllerName + "\r\n";
               buffer = buffer + "Executing Method: " + executingMethod + "\r\n";
               buffer = buffer + "Notes: " + notes + "\r\n";
               // Telnet is labelled TCP here, while Serial, 0 and any other value fall through to
               // the default line.
               switch (schedule.ConnectionMethod)
               {
                    case Schedule.ConnectMethod.Modem:
                         buffer = buffer + "Connect Method: Modem\r\n";
                         break;
                    case Schedule.ConnectMethod.Telnet:
                         buffer = buffer + "Connect Method: TCP\r\n";
                         break;
                    case Schedule.ConnectMethod.PPP:
                         buffer = buffer + "Connect Method: PPP\r\n";
                         break;
                    default:
                         buffer = buffer + "Connect Method: No method defined!\r\n";
                         break;
               }
               buffer = buffer + "Phone/Com: " + schedule.PhoneNumber + ": " + schedule.ComPort + "\r\n";
               buffer = buffer + "IP/Port: " + schedule.IPAddress + ": " + schedule.TelnetPort + "\r\n";
               // Comparison is by exact runtime type, so an Hourly schedule, or any class derived
               // from one of these four, is logged as unknown.
               if(schedule.GetType() == typeof(Minutely))
               {
                    buffer = buffer + "Schedule Type: Minutely Alarm\r\n";

               }
               else if(schedule.GetType() == typeof(Daily))
               {
                    buffer = buffer + "Schedule Type: Daily Data\r\n";
               }
               else if(schedule.GetType() == typeof(Monthly))
               {
                    buffer = buffer + "Schedule Type: Monthly Data\r\n";

               }
               else if(schedule.GetType() == typeof(Weekly))
               {
                    buffer = buffer + "Schedule Type: Weekly Data\r\n";
               }
               else
               {
                    buffer = buffer + "Schedule Type is unknown!\r\n";
               }
               buffer = buffer + "\r\n**************END**************\r\n";
			
               try
               {
                    // The true argument opens the file in append mode and creates it if it does
                    // not exist.
                    System.IO.StreamWriter streamReader = new System.IO.StreamWriter(fileName, true);
                    streamReader.WriteLine(buffer);
                    streamReader.Close();
               }
               catch(Exception ex)
               {
                    // Failures only go to the console, so the caller learns of them solely through
                    // the false return value.
                    Console.WriteLine(ex);
                    result = false;
               }
               return result;
          }
     }
}
