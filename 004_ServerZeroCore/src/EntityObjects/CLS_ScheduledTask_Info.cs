/*
 * Describes when and how often a task runs. It holds a periodicity, a frequency, an occurrence
 * count, a start date and time, retry and monitor intervals, day lists, a monthly rule and
 * attached conditional tasks. Integer settings are clamped to a floor in both setter and getter,
 * so callers never read a value below it. A fresh instance is a daily, enabled schedule dated at
 * construction, with three retries.
 */
using ServerZeroCore.Global;
using System;
using System.Collections.Generic;

namespace ServerZeroCore.EntityObjects
{
    #region ScheduledTask

    public class CLS_ScheduledTask_Info
    {
        #region
        public class FieldName
        {
            public const string Key = "Key";
            public const string TaskKey = "TaskKey";
            public const string Periodicity = "Periodicity";
            public const string Frequency = "Frequency";
            public const string Ocurrences = "Ocurrences";
            public const string Date = "Date";
            public const string Time = "Time";
            public const string Retries = "Retries";
            public const string RetryTime = "RetryTime";
            public const string MonitorTime = "MonitorTime";
            public const string DaysOfWeek = "DaysOfWeek";
            public const string DaysOfMonth = "DaysOfMonth";
            public const string MonthRule = "MonthRule";
            public const string Enabled = "Enabled";
        }
        #endregion

        #region Logic & Attributes

        public string Key { get; set; }
        public string TaskKey { get; set; }
        /// <summary>
        /// Defaults to DIARIO, so an instance whose periodicity is never assigned reads as daily.
        /// </summary>
        public Enumeradores.ePeriodicidad Periodicity { get; set; } =Enumeradores.ePeriodicidad.DIARIO;
        private int m_Frequency = 1;
        public int Frequency
        {
            // The getter repeats the setter's floor. For example, assigning 0 or -5 stores 1, and
            // reading also yields 1.
            get { return m_Frequency >= 1 ? m_Frequency : 1; }
            set { m_Frequency = value < 1 ? 1 : value; }
        }
        /// <summary>
        /// Floor is 0 rather than 1, so zero occurrences is a valid stored value.
        /// </summary>
        private int m_Ocurrences = 0;
        public int Ocurrences
        {
            get { return m_Ocurrences >= 0 ? m_Ocurrences : 0; }
            set { m_Ocurrences = value < 0 ? 0 : value; }
        }
        /// <summary>
        /// Both defaults are evaluated once per instance at construction. Date keeps only today's
        /// date at midnight, while Time keeps the full current date and time.
        /// </summary>
        public DateTime Date { get; set; } = DateTime.Now.Date;
        public DateTime Time { get; set; } = DateTime.Now;
        /// <summary>
        /// Retries may be 0, whereas RetryTime and MonitorTime below are floored at 1.
        /// </summary>
        private int m_Retries = 3;
        public int Retries
        {
            get { return m_Retries >= 0 ? m_Retries : 0; }
            set { m_Retries = value < 0 ? 0 : value; }
        }
        private int m_RetryTime = 15;
        public int RetryTime
        {
            get { return m_RetryTime >= 1 ? m_RetryTime : 1; }
            set { m_RetryTime = value < 1 ? 1 : value; }
        }
        private int m_MonitorTime = 1;
        public int MonitorTime
        {
            get { return m_MonitorTime >= 1 ? m_MonitorTime : 1; }
            set { m_MonitorTime = value < 1 ? 1 : value; }
        }

        /// <summary>
        /// Plain strings with no format checked here, unlike the clamped integers.
        /// </summary>
        public string DaysOfWeek { get; set; }
        public string DaysOfMonth { get; set; }
        public Enumeradores.eReglasMensuales MonthRule { get; set; }
        public bool Enabled { get; set; } = true;

        /// <summary>
        /// No initializer, so this is null until assigned.
        /// </summary>
        public List<CLS_ConditionalTask_Info> ConditionalTasks { get; set; }

        #endregion
    }

    #endregion

}
