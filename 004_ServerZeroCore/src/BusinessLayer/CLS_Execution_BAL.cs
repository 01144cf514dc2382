/*
 * Tracks execution state for scheduled tasks in memory and on disk, and decides whether each task
 * is due to run. The in-memory list is looked up by ScheduledTaskKey, trimmed and ignoring case,
 * and is guarded by locking on the list itself. Save replaces any entry with the same key, and
 * RemoveOld drops entries whose key no longer appears in the configuration table. On disk each
 * task has a JSON file in TEMP/TASKEXEC under the application base directory, written by SaveFile
 * and read by LoadFile. Each IsTimeToExecute method starts from LoadFile, computes NextExecution
 * from the periodicity and retry state, and sets IsTimeToExecute; the daily and monitoring checks
 * may also write a default first execution back to disk.
 */
using ServerZeroCore.EntityObjects;
using ServerZeroCore.Global;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using LORVAVEX.EVRERA.BusinessLayer;

namespace ServerZeroCore.BusinessLayer
{
    /// <summary>
    /// Each instance owns its own list, so code that must see the same in-memory state has to share
    /// one instance.
    /// </summary>
    public class CLS_Execution_BAL
    {
        /// <summary>
        /// Doubles as the lock object: every read or write of the list happens inside
        /// lock(Executions). Because Save removes a match before adding, it keeps at most one entry
        /// per key.
        /// </summary>
        private List<CLS_Execution_Info> Executions = new List<CLS_Execution_Info>();

        /// <summary>
        /// Save Executions.
        /// </summary>
        /// <param name="ExecutionInfo">Execution Info.</param>
        public void Save(CLS_Execution_Info ExecutionInfo)
        {
            // A null info or a blank key is ignored without error, so such entries never reach the
            // list.
            if (ExecutionInfo != null && !String.IsNullOrWhiteSpace(ExecutionInfo.ScheduledTaskKey))
            {
                lock (Executions)
                {
                    // Keys are compared trimmed and ignoring case, so " Task1" and "task1" address
                    // the same entry.
                    CLS_Execution_Info info = Executions.Find(x => !String.IsNullOrWhiteSpace(x.ScheduledTaskKey) && x.ScheduledTaskKey.Trim().Equals(ExecutionInfo.ScheduledTaskKey.Trim(), StringComparison.OrdinalIgnoreCase));
                    if (info != null)
                    {
                        Executions.Remove(info);
                    }
                    // The new object replaces the old one rather than merging with it, and it ends
                    // up at the end of the list.
                    Executions.Add(ExecutionInfo);
                }
            }
        }

        /// <summary>
        /// Find Executions.
        /// </summary>
        /// <param name="ScheduledTaskKey">key of scheduled task.</param>
        /// <returns>Execution info, or null if not found.</returns>
        public CLS_Execution_Info Find(string ScheduledTaskKey)
        {
            // A blank or whitespace key returns null without taking the lock.
            if (!String.IsNullOrWhiteSpace(ScheduledTaskKey))
            {
                lock (Executions)
                {
                    CLS_Execution_Info info = Executions.Find(x => !String.IsNullOrWhiteSpace(x.ScheduledTaskKey) && x.ScheduledTaskKey.Trim().Equals(ScheduledTaskKey.Trim(), StringComparison.OrdinalIgnoreCase));
                    if (info != null)
                    {
                        return info;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// Remove Execution.
        /// </summary>
        /// <param name="ScheduledTaskKey">key of  scheduled task.</param>
        public void Remove(string ScheduledTaskKey)
        {
            // A blank key is a no-op, and so is a key with no matching entry.
            if (!String.IsNullOrWhiteSpace(ScheduledTaskKey))
            {
                lock (Executions)
                {
                    CLS_Execution_Info info = Executions.Find(x => !String.IsNullOrWhiteSpace(x.ScheduledTaskKey) && x.ScheduledTaskKey.Trim().Equals(ScheduledTaskKey.Trim(), StringComparison.OrdinalIgnoreCase));
                    if (info != null)
                    {
                        Executions.Remove(info);
                    }
                }
            }
        }

        /// <summary>
        /// Remove Old Executions.
        /// </summary>
        public void RemoveOld(DS_Configuration.ScheduledTaskDataTable ScheduledTasks)
        {
            try
            {
                // A null or empty configuration table is taken to mean that no tasks exist, so
                // every tracked execution is dropped.
                if (ScheduledTasks == null || ScheduledTasks.Rows.Count <= 0)
                {
                    lock (Executions)
                    {
                        Executions.Clear();
                    }
                }
                else
                {
                    lock (Executions)
                    {
                        // Matches are collected first and removed after the loop, because removing
                        // from a List while a foreach is enumerating it throws
                        // InvalidOperationException.
                        List<CLS_Execution_Info> Removes = new List<CLS_Execution_Info>();
                        foreach (CLS_Execution_Info info in Executions)
                        {
                            // Builds a DataTable.Select filter in which single quotes in the key
                            // are doubled, so ab'c becomes Key = 'ab''c'. Unlike the other
                            // lookups, the key is not trimmed here. Entries with a blank key are
                            // always removed.
                            if (String.IsNullOrWhiteSpace(info.ScheduledTaskKey) || ScheduledTasks.Select(String.Format("Key = '{0}'", info.ScheduledTaskKey.Replace("'", "''"))).Length == 0)
                            {
                                Removes.Add(info);
                            }
                        }

                        foreach (CLS_Execution_Info info in Removes)
                        {
                            Executions.Remove(info);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Failures are logged and swallowed. Removals run only after the scan ends, so an
                // exception thrown by Select leaves the list unchanged.
                Funciones.Log(String.Format("Delete: {0}", ex.Message), EventLogEntryType.Error, 0);
            }
        }

        /// <summary>
        /// Save Execution on disk.
        /// </summary>
        public bool SaveFile(CLS_Execution_Info ExecutionInfo)
        {
            try
            {
                // Returns false instead of throwing when the info is missing or has no usable key.
                if (ExecutionInfo == null || String.IsNullOrWhiteSpace(ExecutionInfo.ScheduledTaskKey))
                {
                    return false;
                }
                // Must match the directory built in LoadFile, or saved state will not be found on
                // the next load.
                string dir = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TEMP", "TASKEXEC");
                if (!Directory.Exists(dir))
                {
                    Directory.CreateDirectory(dir);
                }
                // The file name is the trimmed key plus ".date", so key " T1 " is stored as
                // T1.date.
                string filename = String.Format("{0}.date", ExecutionInfo.ScheduledTaskKey.Trim());
                string filepath = Path.Combine(dir, filename);
                // SpecifyKind changes only the kind label to UTC and does not shift the clock
                // value; LoadFile sets the label back to Unspecified after reading.
                ExecutionInfo.LastExecution = DateTime.SpecifyKind(ExecutionInfo.LastExecution, DateTimeKind.Utc);
                ExecutionInfo.NextExecution = DateTime.SpecifyKind(ExecutionInfo.NextExecution, DateTimeKind.Utc);
                // The due flag is cleared before serializing, so a stored file never says a task
                // is due; LoadFile also resets it, and the flag is recomputed after every load.
                ExecutionInfo.IsTimeToExecute = false;
                string fileContent = CLS_Json.SerializeObject(ExecutionInfo);
                Funciones.FileWriteAllText(filepath, fileContent, 10000);
                return true;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                Funciones.Log(String.Format("LoadLastScheduledTaskExecution: {0}", ex.Message), EventLogEntryType.Error, 0);
                return false;
            }
        }

        /// <summary>
        /// Load Execution from disk.
        /// </summary>
        public CLS_Execution_Info LoadFile(string ScheduledTaskKey)
        {
            // A blank key returns null, the same result a caller gets after a read failure.
            if (String.IsNullOrWhiteSpace(ScheduledTaskKey))
            {
                return null;
            }
            CLS_Execution_Info ExecutionInfo = null;
            try
            {
                string dir = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TEMP", "TASKEXEC");
                if (!Directory.Exists(dir))
                {
                    Directory.CreateDirectory(dir);
                }
                string filename = String.Format("{0}.date", ScheduledTaskKey.Trim());
                string filepath = Path.Combine(dir, filename);
                // A missing file gives a fresh record with LastExecution = DateTime.MinValue and
                // CurrentAttempt 0, which the IsTimeToExecute methods treat as a task that has
                // never run. The key is kept untrimmed in this record.
                if (!File.Exists(filepath))
                {
                    return new CLS_Execution_Info() { ScheduledTaskKey = ScheduledTaskKey, LastExecution = DateTime.MinValue, CurrentAttempt = 0 };
                }
                string strFileContent = Funciones.FileReadAllText(filepath, 10000);
                // If deserializing yields null or an object of another type, the as-cast gives
                // null, and the next check returns the same fresh never-run record.
                ExecutionInfo = CLS_Json.DeserializeObject(strFileContent, typeof(CLS_Execution_Info)) as CLS_Execution_Info;
                if (ExecutionInfo == null)
                {
                    return new CLS_Execution_Info() { ScheduledTaskKey = ScheduledTaskKey, LastExecution = DateTime.MinValue, CurrentAttempt = 0 };
                }
                // Undoes the UTC label that SaveFile applied, without changing the time value.
                ExecutionInfo.LastExecution = DateTime.SpecifyKind(ExecutionInfo.LastExecution, DateTimeKind.Unspecified);
                ExecutionInfo.NextExecution = DateTime.SpecifyKind(ExecutionInfo.NextExecution, DateTimeKind.Unspecified);
                ExecutionInfo.IsTimeToExecute = false;
            }
            catch (Exception ex)
            {
                Console.WriteLine(ex.Message);
                Funciones.Log(String.Format("LoadFromDisk: {0}", ex.Message), EventLogEntryType.Error, 0);
            }
            // After an exception this returns null, and the IsTimeToExecute methods below then
            // return null as well.
            return ExecutionInfo;
        }

        /// <summary>
        /// Check if scheduled task need execution time.
        /// </summary>
        /// <param name="ScheduledTask">Scheduled Task info.</param>
        /// <returns>Execution info telling whether it is time to execute the specified task.</returns>
        public CLS_Execution_Info IsTimeToExecuteTask(CLS_ScheduledTask_Info ScheduledTask)
        {
            // ScheduledTask must not be null, because its Periodicity is read directly. SEMANAL,
            // MENSUAL and any unlisted value return null, which callers cannot tell apart from a
            // load failure.
            switch (ScheduledTask.Periodicity)
            {
                case Global.Enumeradores.ePeriodicidad.FECHA_ESPECIFICA:
                    return IsTimeToExecuteDateTask(ScheduledTask);
                case Global.Enumeradores.ePeriodicidad.DIARIO:
                    return IsTimeToExecuteDailyTask(ScheduledTask);
                case Global.Enumeradores.ePeriodicidad.SEMANAL:
                    return null;
                case Global.Enumeradores.ePeriodicidad.MENSUAL:
                    return null;
                case Global.Enumeradores.ePeriodicidad.MONITOREO:
                    return IsTimeToExecuteMonitoringTask(ScheduledTask);
                default:
                    return null;
            }
        }

        /// <summary>
        /// Check if scheduled task has a specified date and need it for execution.
        /// </summary>
        /// <param name="ScheduledTask">Scheduled Task info.</param>
        /// <returns>Execution info telling whether it is time to execute the specified task.</returns>
        public CLS_Execution_Info IsTimeToExecuteDateTask(CLS_ScheduledTask_Info ScheduledTask)
        {
            CLS_Execution_Info ExecutionInfo = LoadFile(ScheduledTask.Key);
            if (ExecutionInfo == null)
            {
                return null;
            }
            // The first-run or normal branch applies when no retry is pending, or when the task
            // allows no retries; otherwise the retry branch below applies.
            if (ExecutionInfo.CurrentAttempt <= 0 || ScheduledTask.Retries == 0)
            {
                // A one-off date task can only become due while it has never run. Once
                // LastExecution is set and no retry is pending, the loaded NextExecution is kept
                // and IsTimeToExecute stays false.
                if (ExecutionInfo.LastExecution == DateTime.MinValue)
                {
                    ExecutionInfo.HasLastExecution = false;
                    // Joins the day part of Date with the clock part of Time; for example, a Time
                    // of 08:30:00 gives that day at 08:30:00. Milliseconds are dropped.
                    ExecutionInfo.NextExecution = new DateTime(ScheduledTask.Date.Year, ScheduledTask.Date.Month, ScheduledTask.Date.Day, ScheduledTask.Time.Hour, ScheduledTask.Time.Minute, ScheduledTask.Time.Second);
                    if (DateTime.Now >= ExecutionInfo.NextExecution)
                    {
                        ExecutionInfo.IsTimeToExecute = true;
                    }
                }
            }
            else
            {
                // The retry wait is measured from the last attempt. Math.Abs makes a negative
                // RetryTime act as a positive one, so -5 waits 5 minutes.
                ExecutionInfo.NextExecution = ExecutionInfo.LastExecution.AddMinutes(Math.Abs(ScheduledTask.RetryTime));
                if (DateTime.Now >= ExecutionInfo.NextExecution)
                {
                    ExecutionInfo.IsTimeToExecute = true;
                }
            }
            return ExecutionInfo;
        }

        /// <summary>
        /// Check if daily scheduled task need execution time.
        /// </summary>
        /// <param name="ScheduledTask">Scheduled Task info.</param>
        /// <returns>Execution info telling whether it is time to execute the specified task.</returns>
        public CLS_Execution_Info IsTimeToExecuteDailyTask(CLS_ScheduledTask_Info ScheduledTask, bool SaveDefaultExecution = true)
        {
            CLS_Execution_Info ExecutionInfo = LoadFile(ScheduledTask.Key);
            if (ExecutionInfo == null)
            {
                return null;
            }

            DateTime DateNow = DateTime.Now;
            if (ExecutionInfo.CurrentAttempt <= 0 || ScheduledTask.Retries == 0)
            {
                if (ExecutionInfo.LastExecution == DateTime.MinValue)
                {
                    ExecutionInfo.HasLastExecution = false;
                    // On a first run, a scheduled time that has already passed today sets
                    // LastExecution to now; otherwise it is set back by Frequency days. Example:
                    // Frequency 1, Time 09:00, now 08:00 gives yesterday 08:00, and the lines
                    // below give today 09:00. At now 10:00, LastExecution is now and the next run
                    // is tomorrow at 09:00, so today's slot is skipped.
                    int intDaysPrev = DateNow.TimeOfDay >= ScheduledTask.Time.TimeOfDay ? 0 : -Math.Abs(ScheduledTask.Frequency);
                    ExecutionInfo.LastExecution = DateNow.AddDays(intDaysPrev);
                    // Persisting the baseline stops it from being recomputed from a new
                    // DateTime.Now on each later check. When SaveDefaultExecution is false, the
                    // baseline exists only in the returned object.
                    if (SaveDefaultExecution)
                    {
                        SaveFile(ExecutionInfo);
                    }
                }
                ExecutionInfo.NextExecution = new DateTime(ExecutionInfo.LastExecution.Year, ExecutionInfo.LastExecution.Month, ExecutionInfo.LastExecution.Day, ScheduledTask.Time.Hour, ScheduledTask.Time.Minute, ScheduledTask.Time.Second);
                // When the last run was today before the task time, today's slot is
                // kept; otherwise the next is last day + Frequency.
                if (ExecutionInfo.LastExecution.Date != DateNow.Date || ExecutionInfo.LastExecution.TimeOfDay >= ScheduledTask.Time.TimeOfDay)
                {
                    ExecutionInfo.NextExecution = ExecutionInfo.NextExecution.AddDays(ScheduledTask.Frequency);
                }

                ExecutionInfo.IsTimeToExecute = DateNow >= ExecutionInfo.NextExecution;

                // Once the stored occurrence count reaches a positive ScheduledTask.Ocurrences,
                // the task is never due again; a value of zero or less means no limit.
                if (ScheduledTask.Ocurrences > 0 && ExecutionInfo.Ocurrences >= ScheduledTask.Ocurrences)
                {
                    ExecutionInfo.IsTimeToExecute = false;
                }
            }
            else
            {
                // In the retry branch the Ocurrences limit is not checked, only the elapsed retry
                // time.
                ExecutionInfo.NextExecution = ExecutionInfo.LastExecution.AddMinutes(Math.Abs(ScheduledTask.RetryTime));
                ExecutionInfo.IsTimeToExecute = DateTime.Now >= ExecutionInfo.NextExecution;
            }
            return ExecutionInfo;
        }

        /// <summary>
        /// Check if monitoring scheduled task need execution time.
        /// </summary>
        /// <param name="ScheduledTask">Scheduled Task info.</param>
        /// <returns>Execution info telling whether it is time to execute the specified task.</returns>
        public CLS_Execution_Info IsTimeToExecuteMonitoringTask(CLS_ScheduledTask_Info ScheduledTask, bool SaveDefaultExecution = true)
        {
            CLS_Execution_Info ExecutionInfo = LoadFile(ScheduledTask.Key);
            if (ExecutionInfo == null)
            {
                return null;
            }

            DateTime DateNow = DateTime.Now;
            // On a first run LastExecution becomes now, so the first execution comes one
            // MonitorTime interval later rather than immediately.
            if (ExecutionInfo.LastExecution == DateTime.MinValue)
            {
                ExecutionInfo.HasLastExecution = false;
                ExecutionInfo.LastExecution = DateNow;
                if (SaveDefaultExecution)
                {
                    SaveFile(ExecutionInfo);
                }
            }
            ExecutionInfo.NextExecution = ExecutionInfo.LastExecution.AddMinutes(ScheduledTask.MonitorTime);
            // The task is due once at least MonitorTime minutes have passed since LastExecution;
            // for example, MonitorTime 15 with a last run at 10:00 is due at 10:15. There is no
            // Math.Abs here, so a zero or negative MonitorTime makes the task due whenever
            // LastExecution is not in the future. CurrentAttempt and retries play no part.
            ExecutionInfo.IsTimeToExecute = (DateNow - ExecutionInfo.LastExecution).TotalMinutes >= ScheduledTask.MonitorTime;

            return ExecutionInfo;
        }
    }
}
