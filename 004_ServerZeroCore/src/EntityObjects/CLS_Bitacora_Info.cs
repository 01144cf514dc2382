/*
 * Plain data holder for one log entry. The three lists hold nested entries of the same type, so
 * one run can be kept as a tree.
 */
using System;
using System.Collections.Generic;

namespace ServerZeroCore.EntityObjects
{
    /// <summary>
    /// One line of the task log; Condicional, Reintentos and Tareas hold the children of a PROGRAMADO run.
    /// </summary>
    public class CLS_Bitacora_Info
    {
        public string ScheduledTaskKey { get; set; }
        public string TaskKey { get; set; }
        public string TaskType { get; set; }
        public string Description { get; set; }
        public string Periodicity { get; set; }
        public DateTime ExecutionDate { get; set; }
        public string Status { get; set; }
        public bool Success { get; set; }
        public string ExecutingMode { get; set; }
        public string Message { get; set; }
        public string ExecutionKey { get; set; }
        public int AttemptNumber { get; set; }
        public int StatusId { get; set; }
        public object Data { get; set; }
        /// <summary>
        /// These lists are null until a caller assigns them, so code walking the tree must test
        /// each one before iterating.
        /// </summary>
        public List<CLS_Bitacora_Info> Condicional { get; set; }
        public List<CLS_Bitacora_Info> Reintentos { get; set; }
        public List<CLS_Bitacora_Info> Tareas { get; set; }
    }
}
