// Stand-in for the TaskScheduler package (Microsoft.Win32.TaskScheduler): the parts of a task definition
// that CLS_WinTaskScheduler sets and reads (principal, description, instances policy, event trigger, program action).
using System;
using System.Collections.Generic;

namespace Microsoft.Win32.TaskScheduler
{
    public enum TaskRunLevel { LUA, Highest }
    public enum TaskInstancesPolicy { Parallel, Queue, IgnoreNew, StopExisting }
    public enum TaskActionType { Execute }

    public class TaskPrincipal
    {
        public string UserId { get; set; }
        /// <summary>The account the task runs as (the UserId it was registered with).</summary>
        public string Account => UserId;
        public TaskRunLevel RunLevel { get; set; }
    }

    public class TaskRegistrationInfo
    {
        public string Description { get; set; }
    }

    public class TaskSettings
    {
        public TaskInstancesPolicy MultipleInstances { get; set; } = TaskInstancesPolicy.IgnoreNew;
    }

    public abstract class Trigger
    {
        public bool Enabled { get; set; } = true;
    }

    /// <summary>
    /// Starts the task when an event matching the subscription (log path, provider name, EventID) is written.
    /// </summary>
    public class EventTrigger : Trigger
    {
        public string Subscription { get; set; }
    }

    public abstract class Action
    {
        public abstract TaskActionType ActionType { get; }
    }

    public class ExecAction : Action
    {
        public ExecAction() { }
        public ExecAction(string path, string arguments = null, string workingDirectory = null)
        {
            Path = path;
            Arguments = arguments;
            WorkingDirectory = workingDirectory;
        }

        public override TaskActionType ActionType => TaskActionType.Execute;
        public string Path { get; set; }
        public string Arguments { get; set; }
        public string WorkingDirectory { get; set; }
    }

    public class TaskDefinition : IDisposable
    {
        public TaskPrincipal Principal { get; } = new TaskPrincipal();
        public TaskRegistrationInfo RegistrationInfo { get; } = new TaskRegistrationInfo();
        public TaskSettings Settings { get; } = new TaskSettings();
        public List<Trigger> Triggers { get; } = new List<Trigger>();
        public List<Action> Actions { get; } = new List<Action>();
        public void Dispose() { }
    }
}
