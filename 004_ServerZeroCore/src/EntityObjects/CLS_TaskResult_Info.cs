/*
 * Records the outcome of one task run: status, message, any returned data, whether it timed out,
 * the task definition, whether it was scheduled and when it ran.
 */
using ServerZeroCore.Global;
using System;
using static ServerZeroCore.Global.Enumeradores;

namespace ServerZeroCore.EntityObjects
{
    public class CLS_TaskResult_Info
    {
        /// <summary>
        /// Each instance gets its own new Guid, which only this class can replace.
        /// </summary>
        public Guid Id { get; private set; } = Guid.NewGuid();
        public eTaskStatus Status { get; set; }
        public string Message { get; set; }
        public object Data { get; set; }
        public bool TimeOut { get; set; }
        public CLS_Task_Info TaskInfo { get; set; }
        public bool HasScheduled { get; set; }
        public DateTime ExecutionDate { get; set; }
    }
}
