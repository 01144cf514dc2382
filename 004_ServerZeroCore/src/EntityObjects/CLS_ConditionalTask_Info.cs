using static ServerZeroCore.Global.Enumeradores;

namespace ServerZeroCore.EntityObjects
{
    /// <summary>
    /// Task run after a scheduled task (or one item of its list) ends with Condition; NONE means always.
    /// </summary>
    public class CLS_ConditionalTask_Info
    {
        public string Key { get; set; }
        public string ScheduledTaskKey { get; set; }
        public string ConditionalTaskKey { get; set; }
        public string TaskListItemKey { get; set; }
        public eTaskStatus Condition { get; set; }
    }
}
