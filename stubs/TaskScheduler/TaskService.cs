// Stand-in for the TaskScheduler package (Microsoft.Win32.TaskScheduler): a task service that keeps the
// registered tasks as XML files in the user's application data folder, starts their programs on Run, and
// runs a task with an event trigger when a matching entry is written to the event log (needs an event log
// that raises EntryWritten: on Mono, MONO_EVENTLOG_TYPE=local:<folder>).
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using System.Xml.Linq;

namespace Microsoft.Win32.TaskScheduler
{
    public class TaskService : IDisposable
    {
        internal static readonly string StorePath = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "TaskScheduler");

        public TaskFolder RootFolder { get; } = new TaskFolder();

        public TaskDefinition NewTask() => new TaskDefinition();

        /// <summary>The registered task, or null.</summary>
        public Task GetTask(string taskPath)
        {
            string file = TaskFolder.FileOf(taskPath);
            if (!File.Exists(file)) return null;

            var xml = XElement.Load(file);
            var td = new TaskDefinition();
            td.Principal.UserId = (string)xml.Element("UserId");
            td.Principal.RunLevel = (TaskRunLevel)Enum.Parse(typeof(TaskRunLevel), (string)xml.Element("RunLevel"));
            td.RegistrationInfo.Description = (string)xml.Element("Description");
            td.Settings.MultipleInstances = (TaskInstancesPolicy)Enum.Parse(typeof(TaskInstancesPolicy), (string)xml.Element("MultipleInstances"));
            foreach (var trigger in xml.Elements("EventTrigger"))
                td.Triggers.Add(new EventTrigger { Enabled = (bool)trigger.Attribute("Enabled"), Subscription = trigger.Value });
            foreach (var exec in xml.Elements("Exec"))
                td.Actions.Add(new ExecAction((string)exec.Attribute("Path"), (string)exec.Attribute("Arguments"), (string)exec.Attribute("WorkingDirectory")));
            // Windows Task Scheduler fires event triggers system-wide. Here a trigger fires only
            // inside a process that has fetched or registered the task, and only while that
            // process runs.
            return new Task(taskPath, td).Armed();
        }

        public void Dispose() { }
    }

    public class TaskFolder
    {
        internal static string FileOf(string name) => System.IO.Path.Combine(TaskService.StorePath, name + ".xml");

        public Task RegisterTaskDefinition(string path, TaskDefinition definition)
        {
            Directory.CreateDirectory(TaskService.StorePath);
            new XElement("Task",
                new XElement("UserId", definition.Principal.UserId),
                new XElement("RunLevel", definition.Principal.RunLevel),
                new XElement("Description", definition.RegistrationInfo.Description),
                new XElement("MultipleInstances", definition.Settings.MultipleInstances),
                definition.Triggers.OfType<EventTrigger>().Select(x => new XElement("EventTrigger", new XAttribute("Enabled", x.Enabled), x.Subscription)),
                definition.Actions.OfType<ExecAction>().Select(x => new XElement("Exec", new XAttribute("Path", x.Path ?? ""),
                    new XAttribute("Arguments", x.Arguments ?? ""), new XAttribute("WorkingDirectory", x.WorkingDirectory ?? ""))))
                .Save(FileOf(path));
            return new TaskService().GetTask(path);
        }

        public void DeleteTask(string path, bool exceptionOnNotExists = true)
        {
            if (File.Exists(FileOf(path))) File.Delete(FileOf(path));
            else if (exceptionOnNotExists) throw new FileNotFoundException($"The task {path} does not exist.");
        }
    }

    public class Task
    {
        private static readonly Dictionary<string, EventLog> Watchers = new Dictionary<string, EventLog>();
        private static readonly Dictionary<string, Process> Running = new Dictionary<string, Process>();

        internal Task(string name, TaskDefinition definition)
        {
            Name = name;
            Definition = definition;
        }

        public string Name { get; }
        public TaskDefinition Definition { get; }

        /// <summary>Starts the programs of the task (none while its last run goes on, with IgnoreNew).</summary>
        public void Run()
        {
            lock (Running)
            {
                // Only IgnoreNew is honoured. Parallel, Queue and StopExisting all just start
                // another run, where the real scheduler would queue the run or stop the running
                // instance.
                if (Definition.Settings.MultipleInstances == TaskInstancesPolicy.IgnoreNew && Running.TryGetValue(Name, out var last) && !last.HasExited) return;
                foreach (var action in Definition.Actions.OfType<ExecAction>())
                    Running[Name] = Process.Start(new ProcessStartInfo(action.Path, action.Arguments ?? "") { UseShellExecute = false, WorkingDirectory = action.WorkingDirectory ?? "" });
            }
        }

        /// <summary>Listens, in this process, for the events of the task's event triggers.</summary>
        internal Task Armed()
        {
            foreach (var trigger in Definition.Triggers.OfType<EventTrigger>().Where(x => x.Enabled && !string.IsNullOrEmpty(x.Subscription)))
            {
                string log = Regex.Match(trigger.Subscription, "Path=\"([^\"]+)\"").Groups[1].Value;
                string provider = Regex.Match(trigger.Subscription, "@Name='([^']+)'").Groups[1].Value;
                long eventId = long.Parse(Regex.Match(trigger.Subscription, @"EventID=(\d+)").Groups[1].Value);
                lock (Watchers)
                {
                    string key = $"{Name}|{trigger.Subscription}";
                    if (Watchers.ContainsKey(key) || !EventLog.Exists(log)) continue;
                    var watcher = new EventLog(log);
                    watcher.EntryWritten += (s, e) =>
                    {
                        if (e.Entry.Source == provider && e.Entry.InstanceId == eventId)
                            new TaskService().GetTask(Name)?.Run();
                    };
                    watcher.EnableRaisingEvents = true;
                    // Listens for the life of the process; Mono's finalizer of a listening log fails at exit.
                    GC.SuppressFinalize(watcher);
                    Watchers[key] = watcher;
                }
            }
            return this;
        }
    }
}
