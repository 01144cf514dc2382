using System;

namespace ServerZeroCore.EntityObjects
{
    /// <summary>
    /// Run state of one scheduled task, kept in TEMP/TASKEXEC/&lt;ScheduledTaskKey&gt;.date as JSON.
    /// </summary>
    public class CLS_Execution_Info
    {
        public string ScheduledTaskKey { get; set; }
        public DateTime LastExecution { get; set; }
        public DateTime NextExecution { get; set; }
        public bool IsTimeToExecute { get; set; }
        public bool HasLastExecution { get; set; }
        public int CurrentAttempt { get; set; }
        public int Ocurrences { get; set; }
        public bool Executing { get; set; }
        public string LastExecutionKey { get; set; }
    }
}
