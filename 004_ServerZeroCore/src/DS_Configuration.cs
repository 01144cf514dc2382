/*
 * A hand-built typed DataSet for the configuration file. Each section is a table class declared by
 * a flat list of column names, types and optional defaults, paired with a row class whose
 * properties read and write those columns by name. TypedDataTable makes the table create rows of
 * the paired class, so NewRow, the indexer and Select return typed rows. TypedDataRow turns a null
 * written to a property into DBNull. The constructor registers all seven tables so ReadXml and
 * WriteXml reach them by name, and ScheduledTask adds typed change and deletion events.
 */
using System;
using System.Collections;
using System.Data;

namespace ServerZeroCore
{
    /// <summary>
    /// Typed dataset of the configuration file (CONFIG/&lt;Resources.ConfigurationName&gt;, read and written
    /// with ReadXml/WriteXml). Only the tables, columns and members the code uses.
    /// </summary>
    public class DS_Configuration : DataSet
    {
        /// <summary>
        /// Each table is created once with the dataset and the property is get-only, so the
        /// property and the Tables collection refer to the same object; rows added through one are
        /// seen through the other.
        /// </summary>
        public TaskDataTable Task { get; } = new TaskDataTable();
        public TaskGroupDataTable TaskGroup { get; } = new TaskGroupDataTable();
        public EmailConfigDataTable EmailConfig { get; } = new EmailConfigDataTable();
        public EmailTemplateDataTable EmailTemplate { get; } = new EmailTemplateDataTable();
        public ScheduledTaskDataTable ScheduledTask { get; } = new ScheduledTaskDataTable();
        public ConditionalTasksDataTable ConditionalTasks { get; } = new ConditionalTasksDataTable();
        public GeneralConfigDataTable GeneralConfig { get; } = new GeneralConfigDataTable();

        public DS_Configuration()
        {
            // WriteXml writes DataSetName as the root element of the file, so renaming it changes
            // the shape of the saved configuration.
            DataSetName = "DS_Configuration";
            // A table outside the Tables collection is neither filled by ReadXml nor written by
            // WriteXml. The name each table passes to its base constructor becomes the element
            // name of its rows in the XML.
            Tables.AddRange(new DataTable[] { Task, TaskGroup, EmailConfig, EmailTemplate, ScheduledTask, ConditionalTasks, GeneralConfig });
        }

        #region Base classes

        /// <summary>
        /// Table whose NewRow/Select create rows and arrays of TRow (so "Select(...) as TRow[]" works).
        /// </summary>
        public abstract class TypedDataTable<TRow> : DataTable, IEnumerable where TRow : DataRow
        {
            /// <summary>
            /// Takes the columns in order as name, type and, when present, a default value. Nothing
            /// marks the optional default, so the loop decides from what follows each type.
            /// </summary>
            protected TypedDataTable(string name, params object[] columns) : base(name)
            {
                // columns: name, type, [default value] ...
                for (int i = 0; i < columns.Length; i += 2)
                {
                    // The casts throw InvalidCastException when the list is out of step, for
                    // example when a name is not followed by a Type.
                    var column = Columns.Add((string)columns[i], (Type)columns[i + 1]);
                    // The value after a type is a default unless the value after it is a Type,
                    // which would make it the next column's name. In GeneralConfig, index 3 holds
                    // "ClientHostName", not a Type, so 3578 at index 2 becomes ServicePort's
                    // default. For WinUser, index 15 holds typeof(string), so "ClientAlias" at
                    // index 14 is a name and WinUser gets no default. A final entry such as true
                    // for Enabled is taken because nothing follows it.
                    if (i + 2 < columns.Length && !(i + 3 < columns.Length && columns[i + 3] is Type))
                    {
                        column.DefaultValue = columns[i + 2];
                        // This extra step plus the loop's own step of two moves past name, type
                        // and default, three entries in all.
                        i++;
                    }
                }
            }

            /// <summary>
            /// The cast holds for rows this table creates, since NewRowFromBuilder makes each of
            /// them a TRow.
            /// </summary>
            public TRow this[int index] => (TRow)Rows[index];
            /// <summary>
            /// This is the untyped enumerator of Rows, so a foreach over the table with a TRow loop
            /// variable casts each item.
            /// </summary>
            public IEnumerator GetEnumerator() => Rows.GetEnumerator();
            /// <summary>
            /// DataTable uses this type when it allocates row arrays, which is why Select returns
            /// an array that "as TRow[]" accepts instead of giving null.
            /// </summary>
            protected override Type GetRowType() => typeof(TRow);
            /// <summary>
            /// Activator needs a public constructor of TRow that takes a DataRowBuilder. Every row
            /// class below declares one; a row class without it would fail each time a row is
            /// created.
            /// </summary>
            protected override DataRow NewRowFromBuilder(DataRowBuilder builder) => (TRow)Activator.CreateInstance(typeof(TRow), builder);
        }

        /// <summary>
        /// Row with typed access: a null value is stored as DBNull.
        /// </summary>
        public abstract class TypedDataRow : DataRow
        {
            protected TypedDataRow(DataRowBuilder builder) : base(builder) { }
            /// <summary>
            /// A column holding DBNull makes this cast throw, for strings as well as value types,
            /// so callers test the matching IsXxxNull method first.
            /// </summary>
            protected T Get<T>(string column) => (T)this[column];
            /// <summary>
            /// For example, setting TaskRow.Path to null stores DBNull, after which IsPathNull
            /// returns true and reading Path throws.
            /// </summary>
            protected void Set(string column, object value) => this[column] = value ?? DBNull.Value;
        }

        #endregion

        #region Task

        public class TaskDataTable : TypedDataTable<TaskRow>
        {
            /// <summary>
            /// Twenty-three columns, and no value after any type is a default, since each is
            /// followed by the next name. A new row therefore holds DBNull in every column, and
            /// reading a number or flag before setting it throws.
            /// </summary>
            public TaskDataTable() : base("Task", "Key", typeof(string), "TaskType", typeof(int), "TaskDescription", typeof(string), "Path", typeof(string),
                "Parameters", typeof(string), "Server", typeof(string), "User", typeof(string), "Password", typeof(string), "DataBase", typeof(string),
                "EmailTemplateKey", typeof(string), "Authorization", typeof(string), "AppId", typeof(string), "Title", typeof(string), "Message", typeof(string),
                "Description", typeof(string), "BackgroundApp", typeof(bool), "Index", typeof(int), "ProjectId", typeof(int), "Priority", typeof(int),
                "TimeOut", typeof(int), "KillOnTimeOut", typeof(bool), "RemoteExecution", typeof(bool), "URL", typeof(string)) { }
            /// <summary>
            /// Rows.Remove takes the row out of the table at once rather than leaving it marked as
            /// deleted, so the next WriteXml no longer includes it.
            /// </summary>
            public void RemoveTaskRow(TaskRow row) => Rows.Remove(row);
        }

        public class TaskRow : TypedDataRow
        {
            public TaskRow(DataRowBuilder builder) : base(builder) { }
            public string Key { get => Get<string>("Key"); set => Set("Key", value); }
            public int TaskType { get => Get<int>("TaskType"); set => Set("TaskType", value); }
            public string TaskDescription { get => Get<string>("TaskDescription"); set => Set("TaskDescription", value); }
            public string Path { get => Get<string>("Path"); set => Set("Path", value); }
            public string Parameters { get => Get<string>("Parameters"); set => Set("Parameters", value); }
            public string Server { get => Get<string>("Server"); set => Set("Server", value); }
            public string User { get => Get<string>("User"); set => Set("User", value); }
            public string Password { get => Get<string>("Password"); set => Set("Password", value); }
            public string DataBase { get => Get<string>("DataBase"); set => Set("DataBase", value); }
            public string EmailTemplateKey { get => Get<string>("EmailTemplateKey"); set => Set("EmailTemplateKey", value); }
            public string Authorization { get => Get<string>("Authorization"); set => Set("Authorization", value); }
            public string AppId { get => Get<string>("AppId"); set => Set("AppId", value); }
            public string Title { get => Get<string>("Title"); set => Set("Title", value); }
            public string Message { get => Get<string>("Message"); set => Set("Message", value); }
            public string Description { get => Get<string>("Description"); set => Set("Description", value); }
            public bool BackgroundApp { get => Get<bool>("BackgroundApp"); set => Set("BackgroundApp", value); }
            public int Index { get => Get<int>("Index"); set => Set("Index", value); }
            public int ProjectId { get => Get<int>("ProjectId"); set => Set("ProjectId", value); }
            public int Priority { get => Get<int>("Priority"); set => Set("Priority", value); }
            public int TimeOut { get => Get<int>("TimeOut"); set => Set("TimeOut", value); }
            public bool KillOnTimeOut { get => Get<bool>("KillOnTimeOut"); set => Set("KillOnTimeOut", value); }
            public bool RemoteExecution { get => Get<bool>("RemoteExecution"); set => Set("RemoteExecution", value); }
            public string URL { get => Get<string>("URL"); set => Set("URL", value); }
            public bool IsTaskTypeNull() => IsNull("TaskType");
            public bool IsTaskDescriptionNull() => IsNull("TaskDescription");
            public bool IsPathNull() => IsNull("Path");
            public bool IsParametersNull() => IsNull("Parameters");
            public bool IsServerNull() => IsNull("Server");
            public bool IsUserNull() => IsNull("User");
            public bool IsPasswordNull() => IsNull("Password");
            public bool IsDataBaseNull() => IsNull("DataBase");
            public bool IsEmailTemplateKeyNull() => IsNull("EmailTemplateKey");
            public bool IsAuthorizationNull() => IsNull("Authorization");
            public bool IsAppIdNull() => IsNull("AppId");
            public bool IsTitleNull() => IsNull("Title");
            public bool IsMessageNull() => IsNull("Message");
            public bool IsDescriptionNull() => IsNull("Description");
            public bool IsBackgroundAppNull() => IsNull("BackgroundApp");
            public bool IsIndexNull() => IsNull("Index");
            public bool IsProjectIdNull() => IsNull("ProjectId");
            public bool IsPriorityNull() => IsNull("Priority");
            public bool IsTimeOutNull() => IsNull("TimeOut");
            public bool IsKillOnTimeOutNull() => IsNull("KillOnTimeOut");
            public bool IsRemoteExecutionNull() => IsNull("RemoteExecution");
            public bool IsURLNull() => IsNull("URL");
        }

        #endregion

        #region TaskGroup

        public class TaskGroupDataTable : TypedDataTable<TaskGroupRow>
        {
            /// <summary>
            /// Three string columns with no defaults and no IsNull helpers, so reading a column
            /// that was never set throws.
            /// </summary>
            public TaskGroupDataTable() : base("TaskGroup", "Key", typeof(string), "TaskListKey", typeof(string), "TaskKey", typeof(string)) { }
            public void RemoveTaskGroupRow(TaskGroupRow row) => Rows.Remove(row);
        }

        public class TaskGroupRow : TypedDataRow
        {
            public TaskGroupRow(DataRowBuilder builder) : base(builder) { }
            public string Key { get => Get<string>("Key"); set => Set("Key", value); }
            public string TaskListKey { get => Get<string>("TaskListKey"); set => Set("TaskListKey", value); }
            public string TaskKey { get => Get<string>("TaskKey"); set => Set("TaskKey", value); }
        }

        #endregion

        #region EmailConfig

        public class EmailConfigDataTable : TypedDataTable<EmailConfigRow>
        {
            /// <summary>
            /// Port and EnableSSL get no defaults, so IsPortNull and IsEnableSSLNull tell a missing
            /// setting from a value before it is read.
            /// </summary>
            public EmailConfigDataTable() : base("EmailConfig", "Key", typeof(string), "Server", typeof(string), "Port", typeof(int),
                "Login", typeof(string), "Password", typeof(string), "EnableSSL", typeof(bool)) { }
            public void RemoveEmailConfigRow(EmailConfigRow row) => Rows.Remove(row);
        }

        public class EmailConfigRow : TypedDataRow
        {
            public EmailConfigRow(DataRowBuilder builder) : base(builder) { }
            public string Key { get => Get<string>("Key"); set => Set("Key", value); }
            public string Server { get => Get<string>("Server"); set => Set("Server", value); }
            public int Port { get => Get<int>("Port"); set => Set("Port", value); }
            public string Login { get => Get<string>("Login"); set => Set("Login", value); }
            public string Password { get => Get<string>("Password"); set => Set("Password", value); }
            public bool EnableSSL { get => Get<bool>("EnableSSL"); set => Set("EnableSSL", value); }
            public bool IsServerNull() => IsNull("Server");
            public bool IsPortNull() => IsNull("Port");
            public bool IsLoginNull() => IsNull("Login");
            public bool IsPasswordNull() => IsNull("Password");
            public bool IsEnableSSLNull() => IsNull("EnableSSL");
        }

        #endregion

        #region EmailTemplate

        public class EmailTemplateDataTable : TypedDataTable<EmailTemplateRow>
        {
            /// <summary>
            /// Four string columns without defaults. Receivers, CC and Subject have IsNull helpers;
            /// Key has none.
            /// </summary>
            public EmailTemplateDataTable() : base("EmailTemplate", "Key", typeof(string), "Receivers", typeof(string), "CC", typeof(string), "Subject", typeof(string)) { }
            public void RemoveEmailTemplateRow(EmailTemplateRow row) => Rows.Remove(row);
        }

        public class EmailTemplateRow : TypedDataRow
        {
            public EmailTemplateRow(DataRowBuilder builder) : base(builder) { }
            public string Key { get => Get<string>("Key"); set => Set("Key", value); }
            public string Receivers { get => Get<string>("Receivers"); set => Set("Receivers", value); }
            public string CC { get => Get<string>("CC"); set => Set("CC", value); }
            public string Subject { get => Get<string>("Subject"); set => Set("Subject", value); }
            public bool IsReceiversNull() => IsNull("Receivers");
            public bool IsCCNull() => IsNull("CC");
            public bool IsSubjectNull() => IsNull("Subject");
        }

        #endregion

        #region ScheduledTask

        /// <summary>
        /// Handler type for the two typed ScheduledTask events; the argument carries the row
        /// already cast to ScheduledTaskRow.
        /// </summary>
        public delegate void ScheduledTaskRowChangeEventHandler(object sender, ScheduledTaskRowChangeEvent e);

        public class ScheduledTaskRowChangeEvent : EventArgs
        {
            /// <summary>
            /// Action is the DataRowAction of the underlying event, so handlers can tell an added
            /// row from a changed, committed or deleted one.
            /// </summary>
            public ScheduledTaskRowChangeEvent(ScheduledTaskRow row, DataRowAction action) { Row = row; Action = action; }
            public ScheduledTaskRow Row { get; }
            public DataRowAction Action { get; }
        }

        public class ScheduledTaskDataTable : TypedDataTable<ScheduledTaskRow>
        {
            /// <summary>
            /// Only Enabled has a default. Because true comes last in the list, it is taken as a
            /// default, so a new row reads Enabled as true while every other column stays DBNull.
            /// </summary>
            public ScheduledTaskDataTable() : base("ScheduledTask", "Key", typeof(string), "TaskKey", typeof(string), "Periodicity", typeof(int),
                "Frequency", typeof(int), "Ocurrences", typeof(int), "Date", typeof(DateTime), "Time", typeof(DateTime), "Retries", typeof(int),
                "RetryTime", typeof(int), "MonitorTime", typeof(int), "DaysOfWeek", typeof(string), "DaysOfMonth", typeof(string),
                "MonthRule", typeof(int), "Enabled", typeof(bool), true) { }
            /// <summary>
            /// Raised after each RowChanged of this table, with the same row and action as the
            /// untyped event.
            /// </summary>
            public event ScheduledTaskRowChangeEventHandler ScheduledTaskRowChanged;
            public event ScheduledTaskRowChangeEventHandler ScheduledTaskRowDeleting;
            public void RemoveScheduledTaskRow(ScheduledTaskRow row) => Rows.Remove(row);

            protected override void OnRowChanged(DataRowChangeEventArgs e)
            {
                // The base call goes first, so handlers of the untyped RowChanged event run before
                // those of ScheduledTaskRowChanged.
                base.OnRowChanged(e);
                ScheduledTaskRowChanged?.Invoke(this, new ScheduledTaskRowChangeEvent((ScheduledTaskRow)e.Row, e.Action));
            }

            protected override void OnRowDeleting(DataRowChangeEventArgs e)
            {
                // RowDeleting is raised before the row is marked deleted, so
                // ScheduledTaskRowDeleting handlers can still read columns such as Key and
                // TaskKey.
                base.OnRowDeleting(e);
                ScheduledTaskRowDeleting?.Invoke(this, new ScheduledTaskRowChangeEvent((ScheduledTaskRow)e.Row, e.Action));
            }
        }

        public class ScheduledTaskRow : TypedDataRow
        {
            public ScheduledTaskRow(DataRowBuilder builder) : base(builder) { }
            public string Key { get => Get<string>("Key"); set => Set("Key", value); }
            public string TaskKey { get => Get<string>("TaskKey"); set => Set("TaskKey", value); }
            public int Periodicity { get => Get<int>("Periodicity"); set => Set("Periodicity", value); }
            public int Frequency { get => Get<int>("Frequency"); set => Set("Frequency", value); }
            public int Ocurrences { get => Get<int>("Ocurrences"); set => Set("Ocurrences", value); }
            public DateTime Date { get => Get<DateTime>("Date"); set => Set("Date", value); }
            public DateTime Time { get => Get<DateTime>("Time"); set => Set("Time", value); }
            public int Retries { get => Get<int>("Retries"); set => Set("Retries", value); }
            public int RetryTime { get => Get<int>("RetryTime"); set => Set("RetryTime", value); }
            public int MonitorTime { get => Get<int>("MonitorTime"); set => Set("MonitorTime", value); }
            public string DaysOfWeek { get => Get<string>("DaysOfWeek"); set => Set("DaysOfWeek", value); }
            public string DaysOfMonth { get => Get<string>("DaysOfMonth"); set => Set("DaysOfMonth", value); }
            public int MonthRule { get => Get<int>("MonthRule"); set => Set("MonthRule", value); }
            /// <summary>
            /// Enabled has no IsEnabledNull helper; rows made with NewRow start with the default
            /// true, so reading it there does not throw.
            /// </summary>
            public bool Enabled { get => Get<bool>("Enabled"); set => Set("Enabled", value); }
            public bool IsTaskKeyNull() => IsNull("TaskKey");
            public bool IsPeriodicityNull() => IsNull("Periodicity");
            public bool IsFrequencyNull() => IsNull("Frequency");
            public bool IsOcurrencesNull() => IsNull("Ocurrences");
            public bool IsDateNull() => IsNull("Date");
            public bool IsTimeNull() => IsNull("Time");
            public bool IsRetriesNull() => IsNull("Retries");
            public bool IsRetryTimeNull() => IsNull("RetryTime");
            public bool IsMonitorTimeNull() => IsNull("MonitorTime");
            public bool IsDaysOfWeekNull() => IsNull("DaysOfWeek");
            public bool IsDaysOfMonthNull() => IsNull("DaysOfMonth");
            public bool IsMonthRuleNull() => IsNull("MonthRule");
        }

        #endregion

        #region ConditionalTasks

        public class ConditionalTasksDataTable : TypedDataTable<ConditionalTasksRow>
        {
            public ConditionalTasksDataTable() : base("ConditionalTasks", "Key", typeof(string), "ScheduledTaskKey", typeof(string),
                "ConditionalTaskKey", typeof(string), "TaskListItemKey", typeof(string), "Condition", typeof(int)) { }
            /// <summary>
            /// Rows.Add throws for a row that belongs to another table or has already been added,
            /// so the row must come from this table's NewRow.
            /// </summary>
            public void AddConditionalTasksRow(ConditionalTasksRow row) => Rows.Add(row);
            public void RemoveConditionalTasksRow(ConditionalTasksRow row) => Rows.Remove(row);
        }

        public class ConditionalTasksRow : TypedDataRow
        {
            public ConditionalTasksRow(DataRowBuilder builder) : base(builder) { }
            public string Key { get => Get<string>("Key"); set => Set("Key", value); }
            public string ScheduledTaskKey { get => Get<string>("ScheduledTaskKey"); set => Set("ScheduledTaskKey", value); }
            public string ConditionalTaskKey { get => Get<string>("ConditionalTaskKey"); set => Set("ConditionalTaskKey", value); }
            public string TaskListItemKey { get => Get<string>("TaskListItemKey"); set => Set("TaskListItemKey", value); }
            public int Condition { get => Get<int>("Condition"); set => Set("Condition", value); }
            public bool IsScheduledTaskKeyNull() => IsNull("ScheduledTaskKey");
            public bool IsConditionalTaskKeyNull() => IsNull("ConditionalTaskKey");
            public bool IsTaskListItemKeyNull() => IsNull("TaskListItemKey");
            public bool IsConditionNull() => IsNull("Condition");
        }

        #endregion

        #region GeneralConfig

        public class GeneralConfigDataTable : TypedDataTable<GeneralConfigRow>
        {
            /// <summary>
            /// ServicePort and ClientPort default to 3578, ClientHostName to an empty string and
            /// IsMonitorable to false. WinUser and ClientAlias get no default.
            /// </summary>
            public GeneralConfigDataTable() : base("GeneralConfig", "ServicePort", typeof(int), 3578, "ClientHostName", typeof(string), string.Empty,
                "ClientPort", typeof(int), 3578, "IsMonitorable", typeof(bool), false, "WinUser", typeof(string), "ClientAlias", typeof(string)) { }
        }

        /// <summary>
        /// Only WinUser and ClientAlias have IsNull helpers, matching the two columns that start as
        /// DBNull; the other four read their defaults on a new row.
        /// </summary>
        public class GeneralConfigRow : TypedDataRow
        {
            public GeneralConfigRow(DataRowBuilder builder) : base(builder) { }
            public int ServicePort { get => Get<int>("ServicePort"); set => Set("ServicePort", value); }
            public string ClientHostName { get => Get<string>("ClientHostName"); set => Set("ClientHostName", value); }
            public int ClientPort { get => Get<int>("ClientPort"); set => Set("ClientPort", value); }
            public bool IsMonitorable { get => Get<bool>("IsMonitorable"); set => Set("IsMonitorable", value); }
            public string WinUser { get => Get<string>("WinUser"); set => Set("WinUser", value); }
            public string ClientAlias { get => Get<string>("ClientAlias"); set => Set("ClientAlias", value); }
            public bool IsWinUserNull() => IsNull("WinUser");
            public bool IsClientAliasNull() => IsNull("ClientAlias");
        }

        #endregion
    }
}
