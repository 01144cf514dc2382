/*
 * Tests of the due-time rules of CLS_Execution_BAL and of how CLS_Bitacora_BAL reads log entries
 * back. Each ExecutionTests case sets up a schedule, optionally writes its last run through
 * SaveFile, and asks IsTimeToExecuteTask whether it is due. The dates are built relative to
 * DateTime.Now, so each case sits a fixed number of minutes or days from its slot. BitacoraTests
 * saves six entries and checks their read-back order and their grouping by ExecutionKey.
 */
using ServerZeroCore.BusinessLayer;
using ServerZeroCore.EntityObjects;
using System;
using System.Linq;
using Xunit;
using static ServerZeroCore.Global.Enumeradores;

namespace ServerZeroCore.Tests
{
    /// <summary>
    /// Due-time rules of CLS_Execution_BAL; each schedule has a new key, so its TEMP/TASKEXEC file starts empty.
    /// </summary>
    public class ExecutionTests
    {
        /// <summary>
        /// xUnit builds a new class instance for each test, so each test gets its own
        /// CLS_Execution_BAL; the state that matters is the file kept per schedule key.
        /// </summary>
        private readonly CLS_Execution_BAL ExecutionBal = new CLS_Execution_BAL();

        /// <summary>
        /// A new key on each call, so no earlier execution record exists for the schedule.
        /// </summary>
        private static CLS_ScheduledTask_Info Schedule(ePeriodicidad periodicity) =>
            new CLS_ScheduledTask_Info { Key = Guid.NewGuid().ToString(), Periodicity = periodicity };

        /// <summary>
        /// Writes the execution record as if the schedule last ran at `last`, with the given
        /// attempt and occurrence counters.
        /// </summary>
        private void SaveLastRun(CLS_ScheduledTask_Info schedule, DateTime last, int attempt = 0, int ocurrences = 0) =>
            ExecutionBal.SaveFile(new CLS_Execution_Info { ScheduledTaskKey = schedule.Key, LastExecution = last, CurrentAttempt = attempt, Ocurrences = ocurrences });

        [Fact]
        public void SpecificDate_DueOnceAtItsTime_ThenOnlyRetries()
        {
            var past = Schedule(ePeriodicidad.FECHA_ESPECIFICA);
            past.Date = DateTime.Today; past.Time = DateTime.Now.AddMinutes(-1);
            // No record, and today's time passed a minute ago: due.
            Assert.True(ExecutionBal.IsTimeToExecuteTask(past).IsTimeToExecute);

            var future = Schedule(ePeriodicidad.FECHA_ESPECIFICA);
            future.Date = DateTime.Today.AddDays(1); future.Time = DateTime.Now;
            // A date of tomorrow is not due, though the time of day has passed.
            Assert.False(ExecutionBal.IsTimeToExecuteTask(future).IsTimeToExecute);

            SaveLastRun(past, DateTime.Now.AddMinutes(-10));
            // One run after its time with no retry pending (attempt 0): a specific date runs only
            // once.
            Assert.False(ExecutionBal.IsTimeToExecuteTask(past).IsTimeToExecute);

            past.Retries = 3; past.RetryTime = 15;
            SaveLastRun(past, DateTime.Now.AddMinutes(-10), attempt: 1);
            // With attempt 1 the retry waits RetryTime minutes after the last run: 10 minutes have
            // passed, 10 < 15, so not due.
            Assert.False(ExecutionBal.IsTimeToExecuteTask(past).IsTimeToExecute);
            SaveLastRun(past, DateTime.Now.AddMinutes(-16), attempt: 1);
            // 16 minutes ago, 16 >= 15: due for the retry.
            Assert.True(ExecutionBal.IsTimeToExecuteTask(past).IsTimeToExecute);
        }

        [Fact]
        public void Daily_DueAtItsTimeEveryFrequencyDays_UntilTheOcurrences()
        {
            var daily = Schedule(ePeriodicidad.DIARIO);
            daily.Time = DateTime.Now.AddMinutes(-5);
            daily.Ocurrences = 2;
            // First sight after today's time: the first run is tomorrow.
            var first = ExecutionBal.IsTimeToExecuteTask(daily);
            // The next run falls on tomorrow's date.
            Assert.Equal((false, DateTime.Today.AddDays(1)), (first.IsTimeToExecute, first.NextExecution.Date));

            SaveLastRun(daily, DateTime.Now.AddDays(-1), ocurrences: 1);
            // Last run yesterday, 1 of 2 occurrences, and today's time has passed: due.
            Assert.True(ExecutionBal.IsTimeToExecuteTask(daily).IsTimeToExecute);

            daily.Frequency = 2;
            // With Frequency 2 the next run after yesterday is tomorrow: not due.
            Assert.False(ExecutionBal.IsTimeToExecuteTask(daily).IsTimeToExecute);

            daily.Frequency = 1;
            // Run earlier today, before its time: today's slot still comes due.
            SaveLastRun(daily, DateTime.Now.AddMinutes(-10), ocurrences: 1);
            Assert.True(ExecutionBal.IsTimeToExecuteTask(daily).IsTimeToExecute);

            SaveLastRun(daily, DateTime.Now.AddDays(-1), ocurrences: 2);
            // The second occurrence reached Ocurrences = 2: no more runs.
            Assert.False(ExecutionBal.IsTimeToExecuteTask(daily).IsTimeToExecute);
        }

        [Fact]
        public void Monitoring_DueEveryMonitorTimeMinutes()
        {
            var monitoring = Schedule(ePeriodicidad.MONITOREO);
            monitoring.MonitorTime = 5;
            // A new monitoring schedule with no record is not due at once.
            Assert.False(ExecutionBal.IsTimeToExecuteTask(monitoring).IsTimeToExecute);

            SaveLastRun(monitoring, DateTime.Now.AddMinutes(-4));
            // 4 minutes since the last run, under MonitorTime 5: not due; with 6 minutes, due.
            Assert.False(ExecutionBal.IsTimeToExecuteTask(monitoring).IsTimeToExecute);
            SaveLastRun(monitoring, DateTime.Now.AddMinutes(-6));
            Assert.True(ExecutionBal.IsTimeToExecuteTask(monitoring).IsTimeToExecute);
        }
    }

    /// <summary>
    /// Saves entries through the static CLS_Bitacora_BAL.Save and reads them back through an
    /// instance.
    /// </summary>
    public class BitacoraTests
    {
        [Fact]
        public void SavedRuns_ReadBackGroupedUnderTheirScheduledRun()
        {
            string executionKey = Guid.NewGuid().ToString(), remoteKey = Guid.NewGuid().ToString();
            // The entries differ only in mode, key and minutes; the date is the start of the
            // current hour less `minutes`, in whole minutes, e.g. at 14:37 with 10 it is 13:50, so
            // the read-back date can be compared exactly.
            CLS_Bitacora_Info Entry(string mode, string key, int minutes) => new CLS_Bitacora_Info
            {
                ScheduledTaskKey = "S1", TaskKey = "T1", TaskType = nameof(eTipoTarea.MONITOREAR_EQUIPO_EN_RED), Description = "Host",
                ExecutionDate = DateTime.Now.Date.AddHours(DateTime.Now.Hour).AddMinutes(-minutes), Status = "Disponible", Success = true,
                ExecutingMode = mode, Message = "ok", ExecutionKey = key, AttemptNumber = 1, StatusId = (int)eTaskStatus.OK
            };
            // Five entries share executionKey: a PROGRAMADO one with its CONDICIONAL, REINTENTO
            // and two LISTA_DE_TAREAS entries; the REMOTO one has its own key. Their dates rise by
            // one minute in this order.
            foreach (var entry in new[] { Entry("PROGRAMADO", executionKey, 10), Entry("CONDICIONAL", executionKey, 9), Entry("REINTENTO", executionKey, 8),
                Entry("LISTA_DE_TAREAS", executionKey, 7), Entry("LISTA_DE_TAREAS", executionKey, 6), Entry("REMOTO", remoteKey, 5) })
                CLS_Bitacora_BAL.Save(entry);

            var bal = new CLS_Bitacora_BAL();
            // The filter keeps only this test's entries, since today's log also holds those of the
            // other tests.
            var read = bal.GetBitacora(DateTime.Today, DateTime.Today).Where(x => x.ExecutionKey == executionKey || x.ExecutionKey == remoteKey).ToList();
            Assert.Equal(6, read.Count);
            // The first entry read is the earliest, the PROGRAMADO one, with its date, Success and
            // AttemptNumber intact.
            Assert.Equal((DateTime.Now.Date.AddHours(DateTime.Now.Hour).AddMinutes(-10), true, 1), (read[0].ExecutionDate, read[0].Success, read[0].AttemptNumber));

            var grouped = bal.GetBitacora(read);
            // Grouping leaves two rows, one per ExecutionKey; the REMOTO row, the later of the
            // two, comes first.
            Assert.Equal(new[] { "REMOTO", "PROGRAMADO" }, grouped.Select(x => x.ExecutingMode));
            var scheduled = grouped[1];
            // The PROGRAMADO row holds the other entries of its key, sorted by mode: one
            // conditional, one retry and two list items.
            Assert.Equal((1, 1, 2), (scheduled.Condicional.Count, scheduled.Reintentos.Count, scheduled.Tareas.Count));
        }
    }
}
