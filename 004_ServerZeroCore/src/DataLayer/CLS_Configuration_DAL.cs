/*
 * Keeps the service's settings in a typed DataSet that is loaded from one XML file in a
 * configuration folder and written back to it. It also maps the rows to and from the entity
 * objects used by the rest of the program. Construction loads the file or creates it. The
 * entity-level insert, update, delete and enable methods change the in-memory DataSet and then
 * call SaveConfiguration, which rewrites the whole file. The helpers InsertTaskList,
 * DeleteTaskList, InsertConditionalTaskList and DeleteConditionalTasks change memory only, so the
 * method that calls them must save afterwards. Email template bodies are kept apart from the XML
 * as one .html file per template key.
 */
using LORVAVEX.EVRERA.BusinessLayer;
using ServerZeroCore.EntityObjects;
using ServerZeroCore.Global;
using ServerZeroCore.Properties;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;

namespace ServerZeroCore.DataLayer
{
    /// <summary>
    /// The instance owns a single DS_Configuration. Every lookup goes through DataTable.Select with
    /// a string filter: the column name comes from nameof and the value goes through
    /// EscapeFilterValue. Lookups that need one row use only the first match. Secret columns are
    /// encrypted with CLS_Encryption on write and decrypted on read. Most methods wrap any failure
    /// in a new Exception whose message starts with the method name, so nested calls give messages
    /// such as "InsertTask: SaveConfiguration: &lt;cause&gt;". Only the message text of the inner
    /// failure is carried over.
    /// </summary>
    public class CLS_Configuration_DAL
    {
        /// <summary>
        /// LoadConfiguration replaces this with a new instance each time it runs, so references
        /// taken before a reload still point at the old data. Callers can change its tables
        /// directly through this property. Those changes reach disk only at the next
        /// SaveConfiguration.
        /// </summary>
        public DS_Configuration Configuration { get; private set; }

        /// <summary>
        /// Defaults to a CONFIG folder under the application's base directory. Changing the path
        /// after construction does not reload anything. Later saves, body reads and body writes
        /// simply use the new folder, and the next LoadConfiguration reads from it.
        /// </summary>
        public string ConfigurationPath { get; set; } = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CONFIG");

        /// <summary>
        /// Constructor
        /// </summary>
        /// <returns></returns>
        public CLS_Configuration_DAL()
        {
            // The object is ready to use once construction returns, because the file has already
            // been read, or created with defaults, at this point.
            try
            {
                LoadConfiguration();
            }
            catch (Exception ex)
            {
                // A load failure surfaces as "CLS_Configuration_DAL: LoadConfiguration: <cause>",
                // so the caller sees both layers in one message.
                throw new Exception($"CLS_Configuration_DAL: {ex.Message}");
            }
        }

        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="ConfigurationPath"></param>
        /// <returns></returns>
        public CLS_Configuration_DAL(string ConfigurationPath)
        {
            try
            {
                // A null, empty or blank argument is ignored, so the default CONFIG folder is kept
                // and LoadConfiguration does not fail on a missing path.
                if (!string.IsNullOrWhiteSpace(ConfigurationPath))
                {
                    this.ConfigurationPath = ConfigurationPath;
                }

                LoadConfiguration();
            }
            catch (Exception ex)
            {
                throw new Exception($"CLS_Configuration_DAL: {ex.Message}");
            }
        }

        /// <summary>
        /// Escapes a value to be used inside a quoted filter expression
        /// </summary>
        /// <param name="Value"></param>
        /// <returns></returns>
        private static string EscapeFilterValue(string Value)
        {
            // Doubles every single quote so the value stays inside the quoted literal of a Select
            // filter; for example it's becomes it''s. A null value returns null, and string
            // interpolation turns that into nothing, so the filter ends up comparing with an empty
            // literal such as Key=''.
            return Value?.Replace("'", "''");
        }

        /// <summary>
        /// Loads the configuration from the configuration file.
        /// </summary>
        /// <returns></returns>
        public void LoadConfiguration()
        {
            try
            {
                //When ConfigurationPath is empty or null
                if (string.IsNullOrWhiteSpace(ConfigurationPath))
                {
                    // Reached only when the public property was set blank after construction,
                    // because both constructors always leave a non-blank path.
                    throw new Exception("No se recibió la ruta de la configuración.");
                }

                //Gets the path of the XML file
                var xmlConfigurationFilePath = Path.Combine(ConfigurationPath, Resources.ConfigurationName);

                //Initialices the dataset
                Configuration = new DS_Configuration();

                //When the file exists, it's read to obtain its values
                if (File.Exists(xmlConfigurationFilePath))
                {
                    // The text is read first and parsed afterwards, which splits failures in two.
                    // A file that exists but cannot be opened, for example because it is locked,
                    // raises an IOException and is rethrown unchanged. Content that does not parse
                    // takes the backup branch instead.
                    try
                    {
                        var data = Funciones.FileReadAllText(xmlConfigurationFilePath, 10000d);
                        // ReadXml fills the freshly created DataSet. Any error it raises that is
                        // not an IOException falls to the second catch, which moves the file
                        // aside.
                        Configuration.ReadXml(new StringReader(data));
                    }
                    catch (IOException)
                    {
                        //Se propaga el error para no sobrescribir el archivo
                        throw;
                    }
                    catch (Exception)
                    {
                        //Due to a wrong reading, a backup is stored and a new configuration file is created.
                        var FilePath = Path.Combine(ConfigurationPath, $"{DateTime.Now.ToString("yyyMMddHHmmssf")}.BACKUP");
                        // The unreadable file is renamed, not deleted, to a timestamped .BACKUP
                        // name in the same folder. If the rename itself fails, that exception
                        // leaves this catch, the outer catch reports it, and nothing is written.
                        File.Move(xmlConfigurationFilePath, FilePath);
                        // The DataSet is written under the original name so the next start finds a
                        // readable file. No default GeneralConfig row is added on this path,
                        // unlike the missing-file path, so GetEntityGeneralConfig() can return
                        // null until SaveGeneralConfig runs.
                        Configuration.WriteXml(xmlConfigurationFilePath);
                    }
                }
                else
                {
                    // On a first run the folder may not exist yet, and WriteXml needs it to exist.
                    if (!Directory.Exists(ConfigurationPath))
                    {
                        Directory.CreateDirectory(ConfigurationPath);
                    }

                    // When no GeneralConfig row exists yet, a single default row is seeded. Both
                    // ports are set to 3578 and the client host name is empty. The other columns
                    // keep whatever defaults the DataSet defines.
                    if (Configuration.GeneralConfig.Rows.Count <= 0)
                    {
                        var DR = Configuration.GeneralConfig.NewRow() as DS_Configuration.GeneralConfigRow;
                        DR.ClientPort = 3578;
                        DR.ServicePort = 3578;
                        DR.ClientHostName = string.Empty;
                        Configuration.GeneralConfig.Rows.Add(DR);
                    }

                    // Writing the file straight away means the next start takes the read branch
                    // above instead of seeding again.
                    Configuration.WriteXml(xmlConfigurationFilePath);
                }
            }
            catch (Exception ex)
            {
                // Every failure inside, including a rethrown IOException or a failed backup
                // rename, is reported as "LoadConfiguration: <cause>".
                throw new Exception($"LoadConfiguration: {ex.Message}");
            }
        }

        /// <summary>
        /// Saves all the settings to configuration file.
        /// </summary>
        /// <returns></returns>
        public void SaveConfiguration()
        {
            // WriteXml rewrites the whole file from the DataSet. Every table is therefore
            // persisted together, including changes made in memory by the helper methods or by
            // callers through the Configuration property.
            try
            {
                //When ConfigurationPath is empty or null
                if (string.IsNullOrWhiteSpace(ConfigurationPath))
                {
                    // Same guard as in LoadConfiguration, since the public ConfigurationPath can
                    // be set blank at any time.
                    throw new Exception("No se recibió la ruta de la configuración.");
                }

                //When the path doesn't exist, is created
                if (!Directory.Exists(ConfigurationPath))
                {
                    // The folder is created again here, so saving still works if the folder was
                    // removed after loading or if ConfigurationPath now points somewhere new.
                    Directory.CreateDirectory(ConfigurationPath);
                }

                //File path
                var FilePath = Path.Combine(ConfigurationPath, Resources.ConfigurationName);

                //Save the dataset
                Configuration.WriteXml(FilePath);
            }
            catch (Exception ex)
            {
                throw new Exception($"SaveConfiguration: {ex.Message}");
            }
        }

        #region Task

        /// <summary>
        /// Gets the task entity info
        /// </summary>
        /// <param name="TaskRow"></param>
        /// <returns></returns>
        public CLS_Task_Info GetEntityTask(DS_Configuration.TaskRow TaskRow)
        {
            // Key is read without a null check. Every other column is copied only when it is not
            // null, so the entity keeps its own default for unset columns.
            try
            {
                var TaskInfo = new CLS_Task_Info();
                TaskInfo.Key = TaskRow.Key;

                if (!TaskRow.IsTaskTypeNull())
                {
                    // The stored int is cast to eTipoTarea without a range check. A number with no
                    // matching name still becomes an enum value, but it never equals
                    // LISTA_DE_TAREAS.
                    TaskInfo.TaskType = (Enumeradores.eTipoTarea)TaskRow.TaskType;
                }

                if (!TaskRow.IsTaskDescriptionNull())
                {
                    TaskInfo.TaskDescription = TaskRow.TaskDescription;
                }

                if (!TaskRow.IsPathNull())
                {
                    TaskInfo.Path = TaskRow.Path;
                }

                if (!TaskRow.IsParametersNull())
                {
                    TaskInfo.Parameters = TaskRow.Parameters;
                }

                if (!TaskRow.IsServerNull())
                {
                    TaskInfo.Server = TaskRow.Server;
                }

                if (!TaskRow.IsUserNull())
                {
                    TaskInfo.User = TaskRow.User;
                }

                if (!TaskRow.IsPasswordNull())
                {
                    // Blank values are skipped as well as null ones, so Decrypt only receives
                    // non-blank text and the entity keeps its default for an empty secret.
                    // Authorization and AppId below follow the same rule.
                    if (!string.IsNullOrWhiteSpace(TaskRow.Password))
                    {
                        TaskInfo.Password = CLS_Encryption.Decrypt(TaskRow.Password);
                    }
                }

                if (!TaskRow.IsDataBaseNull())
                {
                    TaskInfo.DataBase = TaskRow.DataBase;
                }

                if (!TaskRow.IsEmailTemplateKeyNull())
                {
                    TaskInfo.EmailTemplateKey = TaskRow.EmailTemplateKey;
                }

                if (!TaskRow.IsAuthorizationNull())
                {
                    if (!string.IsNullOrWhiteSpace(TaskRow.Authorization))
                    {
                        TaskInfo.Authorization = CLS_Encryption.Decrypt(TaskRow.Authorization);
                    }
                }

                if (!TaskRow.IsAppIdNull())
                {
                    if (!string.IsNullOrWhiteSpace(TaskRow.AppId))
                    {
                        TaskInfo.AppId = CLS_Encryption.Decrypt(TaskRow.AppId);
                    }
                }

                if (!TaskRow.IsTitleNull())
                {
                    TaskInfo.Title = TaskRow.Title;
                }

                if (!TaskRow.IsMessageNull())
                {
                    TaskInfo.Message = TaskRow.Message;
                }

                if (!TaskRow.IsDescriptionNull())
                {
                    TaskInfo.Description = TaskRow.Description;
                }

                if (!TaskRow.IsBackgroundAppNull())
                {
                    TaskInfo.BackgroundApp = TaskRow.BackgroundApp;
                }

                if (!TaskRow.IsIndexNull())
                {
                    TaskInfo.Index = TaskRow.Index;
                }

                if (!TaskRow.IsProjectIdNull())
                {
                    TaskInfo.ProjectId = TaskRow.ProjectId;
                }

                if (!TaskRow.IsPriorityNull())
                {
                    TaskInfo.Priority = TaskRow.Priority;
                }

                if (!TaskRow.IsTimeOutNull())
                {
                    TaskInfo.TimeOut = TaskRow.TimeOut;
                }

                if (!TaskRow.IsKillOnTimeOutNull())
                {
                    TaskInfo.KillOnTimeOut = TaskRow.KillOnTimeOut;
                }

                if (!TaskRow.IsRemoteExecutionNull())
                {
                    TaskInfo.RemoteExecution = TaskRow.RemoteExecution;
                }

                if (!TaskRow.IsURLNull())
                {
                    TaskInfo.URL = TaskRow.URL;
                }

                //If this is a task list, obtains all the tasks of the list
                if (TaskInfo.TaskType == Enumeradores.eTipoTarea.LISTA_DE_TAREAS)
                {
                    // A task list loads its member links from TaskGroup as key pairs. The member
                    // tasks themselves are not expanded into entities.
                    TaskInfo.TasksList = GetEntityTaskList(TaskInfo.Key);
                }

                return TaskInfo;
            }
            catch (Exception ex)
            {
                throw new Exception($"GetEntityTask: {ex.Message}");
            }
        }

        /// <summary>
        /// Gets the task entity info by key
        /// </summary>
        /// <param name="TaskKey"></param>
        /// <returns></returns>
        public CLS_Task_Info GetEntityTask(string TaskKey)
        {
            try
            {
                // Null or empty returns null at once. A blank key of spaces is still passed to
                // Select and compared literally.
                if (string.IsNullOrEmpty(TaskKey))
                {
                    return null;
                }

                //Finds the row by key
                var Rows = Configuration.Task.Select($"{nameof(DS_Configuration.TaskRow.Key)}='{EscapeFilterValue(TaskKey)}'") as DS_Configuration.TaskRow[];
                // Keys come from Funciones.GenerateId. If two rows ever shared one, only the first
                // would be returned.
                if (Rows != null && Rows.Length > 0)
                {
                    return GetEntityTask(Rows[0]);
                }

                return null;
            }
            catch (Exception ex)
            {
                throw new Exception($"GetEntityTask: {ex.Message}");
            }
        }

        /// <summary>
        /// Gets the entity task by scheduled task key
        /// </summary>
        /// <param name="ScheduledTaskKey"></param>
        /// <returns></returns>
        public CLS_Task_Info GetEntityTaskByScheduledTask(string ScheduledTaskKey)
        {
            try
            {
                // Does two lookups: the scheduled task by its own key, then the task named by its
                // TaskKey. The scheduled task entity is built in full, conditional tasks included,
                // just to read that key.
                var ScheduledTask = GetEntityScheduledTask(ScheduledTaskKey);
                if (ScheduledTask != null && !string.IsNullOrWhiteSpace(ScheduledTask.TaskKey))
                {
                    return GetEntityTask(ScheduledTask.TaskKey);
                }

                // Null is returned in three cases: the scheduled task is missing, it has no task
                // key, or GetEntityTask finds no task for that key.
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception($"GetEntityTaskByScheduledTask: {ex.Message}");
            }
        }

        /// <summary>
        /// Inserts a new task in the configuration file
        /// </summary>
        /// <param name="TaskInfo"></param>
        /// <returns></returns>
        public string InsertTask(CLS_Task_Info TaskInfo)
        {
            try
            {
                //Gets the row to insert
                var DR = Configuration.Task.NewRow() as DS_Configuration.TaskRow;
                // BeginEdit and EndEdit bracket the assignments on the detached row. The row joins
                // the table only at Rows.Add below.
                DR.BeginEdit();
                // A new key is always generated for the row. Any Key already on TaskInfo is not
                // stored; it is used only by the list pruning step further down.
                DR.Key = Funciones.GenerateId();
                DR.TaskType = (int)TaskInfo.TaskType;
                DR.TaskDescription = TaskInfo.TaskDescription;
                DR.Path = TaskInfo.Path;
                DR.Parameters = TaskInfo.Parameters;
                DR.Server = TaskInfo.Server;
                DR.User = TaskInfo.User;

                if (!string.IsNullOrEmpty(TaskInfo.Password))
                {
                    // An empty secret is left unset rather than encrypted, so that column keeps
                    // its default and GetEntityTask skips it when reading back.
                    DR.Password = CLS_Encryption.Encrypt(TaskInfo.Password);
                }

                DR.DataBase = TaskInfo.DataBase;
                DR.EmailTemplateKey = TaskInfo.EmailTemplateKey;

                if (!string.IsNullOrEmpty(TaskInfo.Authorization))
                {
                    DR.Authorization = CLS_Encryption.Encrypt(TaskInfo.Authorization);
                }

                if (!string.IsNullOrEmpty(TaskInfo.AppId))
                {
                    DR.AppId = CLS_Encryption.Encrypt(TaskInfo.AppId);
                }

                DR.Title = TaskInfo.Title;
                DR.Message = TaskInfo.Message;
                DR.Description = TaskInfo.Description;
                DR.BackgroundApp = TaskInfo.BackgroundApp;
                DR.Index = TaskInfo.Index;
                DR.ProjectId = TaskInfo.ProjectId;
                DR.Priority = TaskInfo.Priority;
                DR.TimeOut = TaskInfo.TimeOut;
                DR.KillOnTimeOut = TaskInfo.KillOnTimeOut;
                DR.RemoteExecution = TaskInfo.RemoteExecution;
                DR.URL = TaskInfo.URL;
                DR.EndEdit();

                //Saves the data
                Configuration.Task.Rows.Add(DR);

                //When the task is a Tasks list
                if (TaskInfo.TaskType == Enumeradores.eTipoTarea.LISTA_DE_TAREAS)
                {
                    // DeleteTaskList drops TaskGroup rows filed under the incoming TaskInfo.Key
                    // whose keys are not in TasksList; with a null TaskInfo.Key it does nothing.
                    // InsertTaskList then files the list under the new DR.Key. No link row can
                    // already sit under that new key, so each item becomes a new TaskGroup row
                    // with a generated key, whatever Key it carries.
                    DeleteTaskList(TaskInfo.Key, TaskInfo.TasksList);
                    InsertTaskList(DR.Key, TaskInfo.TasksList);
                }

                //Save de XML
                SaveConfiguration();

                // TaskInfo is not updated with the generated key, so the caller must keep this
                // return value to address the task later.
                return DR.Key;
            }
            catch (Exception ex)
            {
                // If SaveConfiguration fails, the new rows stay in the in-memory tables and are
                // written by the next successful save.
                throw new Exception($"InsertTask: {ex.Message}");
            }
        }

        /// <summary>
        /// Updates a task in the configuration
        /// </summary>
        /// <param name="TaskInfo"></param>
        /// <returns></returns>
        public string UpdateTask(CLS_Task_Info TaskInfo)
        {
            try
            {
                // TaskInfo.Key selects the row. An unknown key returns null below without changing
                // or saving anything.
                var Rows = Configuration.Task.Select($"{nameof(DS_Configuration.TaskRow.Key)}='{EscapeFilterValue(TaskInfo.Key)}'");
                if (Rows != null && Rows.Length > 0)
                {
                    var DR = Rows[0] as DS_Configuration.TaskRow;
                    // Key is never reassigned, so the task keeps its identity. Every other column
                    // is overwritten from TaskInfo, except the secrets handled below.
                    DR.BeginEdit();
                    DR.TaskType = (int)TaskInfo.TaskType;
                    DR.TaskDescription = TaskInfo.TaskDescription;
                    DR.Path = TaskInfo.Path;
                    DR.Parameters = TaskInfo.Parameters;
                    DR.Server = TaskInfo.Server;
                    DR.User = TaskInfo.User;

                    // An empty Password, Authorization or AppId leaves the stored ciphertext as it
                    // was, so a caller can update the other fields without resending secrets.
                    if (!string.IsNullOrEmpty(TaskInfo.Password))
                    {
                        DR.Password = CLS_Encryption.Encrypt(TaskInfo.Password);
                    }

                    DR.DataBase = TaskInfo.DataBase;
                    DR.EmailTemplateKey = TaskInfo.EmailTemplateKey;

                    if (!string.IsNullOrEmpty(TaskInfo.Authorization))
                    {
                        DR.Authorization = CLS_Encryption.Encrypt(TaskInfo.Authorization);
                    }

                    if (!string.IsNullOrEmpty(TaskInfo.AppId))
                    {
                        DR.AppId = CLS_Encryption.Encrypt(TaskInfo.AppId);
                    }

                    DR.Title = TaskInfo.Title;
                    DR.Message = TaskInfo.Message;
                    DR.Description = TaskInfo.Description;
                    DR.BackgroundApp = TaskInfo.BackgroundApp;
                    DR.Index = TaskInfo.Index;
                    DR.ProjectId = TaskInfo.ProjectId;
                    DR.Priority = TaskInfo.Priority;
                    DR.TimeOut = TaskInfo.TimeOut;
                    DR.KillOnTimeOut = TaskInfo.KillOnTimeOut;
                    DR.RemoteExecution = TaskInfo.RemoteExecution;
                    DR.URL = TaskInfo.URL;
                    DR.EndEdit();

                    //When the task is a Tasks list
                    if (TaskInfo.TaskType == Enumeradores.eTipoTarea.LISTA_DE_TAREAS)
                    {
                        //TasksList is deleted to avoid have duplicates
                        DeleteTaskList(TaskInfo.Key, TaskInfo.TasksList);
                        // The order matters. Pruning first drops links whose key is not in
                        // TasksList, then InsertTaskList updates links whose Key matches and adds
                        // the rest. For example, stored links X and Y with a list of [X, item with
                        // blank Key] leave X updated, Y removed and one new link with a generated
                        // key.
                        InsertTaskList(TaskInfo.Key, TaskInfo.TasksList);
                    }

                    //Save de XML
                    SaveConfiguration();

                    // The key returned is the row's existing key, the same as TaskInfo.Key apart
                    // from any difference a case-insensitive Select match allows.
                    return DR.Key;
                }

                return null;
            }
            catch (Exception ex)
            {
                throw new Exception($"UpdateTask: {ex.Message}");
            }
        }

        /// <summary>
        /// Deletes a task in the configuration
        /// </summary>
        /// <param name="TaskKey"></param>
        /// <returns></returns>
        public bool DeleteTask(string TaskKey)
        {
            try
            {
                var Rows = Configuration.Task.Select($"{nameof(DS_Configuration.TaskRow.Key)}='{EscapeFilterValue(TaskKey)}'");
                if (Rows != null && Rows.Length > 0)
                {
                    var DR = Rows[0] as DS_Configuration.TaskRow;
                    // TaskType is read before RemoveTaskRow, while the row is still in the table,
                    // because the list cleanup below depends on it.
                    var TaskType = DR.TaskType;

                    //Deletes the task
                    Configuration.Task.RemoveTaskRow(DR);

                    //When the task is a Tasks list, the task list is deleted
                    if (TaskType == (int)Enumeradores.eTipoTarea.LISTA_DE_TAREAS)
                    {
                        // A null list means every TaskGroup link filed under this task's key is
                        // removed.
                        DeleteTaskList(TaskKey, null);
                    }

                    //Save changes
                    SaveConfiguration();

                    return true;
                }

                // False when no task has the key. Nothing is removed or saved in that case.
                return false;
            }
            catch (Exception ex)
            {
                throw new Exception($"DeleteTask: {ex.Message}");
            }
        }

        /// <summary>
        /// Gets the task list entity info
        /// </summary>
        /// <param name="TaskKey"></param>
        /// <returns></returns>
        public List<CLS_Task_Info.CLS_TaskList_Info> GetEntityTaskList(string TaskKey)
        {
            try
            {
                // Always returns a list, never null. It is empty when the key is blank, the
                // TaskGroup table is empty or no link matches.
                var TaskList = new List<CLS_Task_Info.CLS_TaskList_Info>();

                //Gets the values
                if (!string.IsNullOrWhiteSpace(TaskKey) && Configuration.TaskGroup.Rows.Count > 0)
                {
                    //Finds the row by key
                    var Rows = Configuration.TaskGroup.Select($"{nameof(DS_Configuration.TaskGroupRow.TaskListKey)}='{EscapeFilterValue(TaskKey)}'") as DS_Configuration.TaskGroupRow[];
                    if (Rows != null && Rows.Length > 0)
                    {
                        foreach (var row in Rows)
                        {
                            // Each item carries the link row's own Key, which InsertTaskList and
                            // DeleteTaskList use to recognise existing links, plus the member
                            // TaskKey.
                            var TaskListInfo = new CLS_Task_Info.CLS_TaskList_Info()
                            {
                                Key = row.Key,
                                TaskKey = row.TaskKey
                            };

                            TaskList.Add(TaskListInfo);
                        }
                    }
                }

                return TaskList;
            }
            catch (Exception ex)
            {
                throw new Exception($"GetEntityTaskList: {ex.Message}");
            }
        }

        /// <summary>
        /// Inserts a list of tasks to be executed in the configuration file
        /// </summary>
        /// <param name="TaskKey"></param>
        /// <param name="TaskList"></param>
        /// <returns></returns>
        public void InsertTaskList(string TaskKey, List<CLS_Task_Info.CLS_TaskList_Info> TaskList)
        {
            try
            {
                //List of task to execute
                if (!string.IsNullOrWhiteSpace(TaskKey) && TaskList != null && TaskList.Count > 0)
                {
                    //Insert all tasks in the list
                    foreach (var TaskListInfo in TaskList)
                    {
                        // For each item, an existing link is looked up by list key and item Key.
                        // If one is found it is updated in place; otherwise a new row is built.
                        bool Insert = false;

                        DS_Configuration.TaskGroupRow DR = null;

                        if (!string.IsNullOrWhiteSpace(TaskListInfo.Key))
                        {
                            //Finds the row by key
                            var Rows = Configuration.TaskGroup.Select($"{nameof(DS_Configuration.TaskGroupRow.TaskListKey)}='{EscapeFilterValue(TaskKey)}' AND {nameof(DS_Configuration.TaskGroupRow.Key)}='{EscapeFilterValue(TaskListInfo.Key)}'") as DS_Configuration.TaskGroupRow[];
                            if (Rows != null && Rows.Length > 0)
                            {
                                // Only reachable when the item has a non-blank Key that already
                                // names a link under this same list key.
                                DR = Rows[0];
                            }
                        }

                        //When the row is null, then a new row is inserted
                        if (DR == null)
                        {
                            DR = Configuration.TaskGroup.NewRow() as DS_Configuration.TaskGroupRow;
                            Insert = true;
                        }

                        DR.BeginEdit();
                        // A found row keeps its Key. A new row gets a generated one, so an item
                        // whose Key names no link under this list is added under a fresh key, and
                        // that key is not written back to the item.
                        DR.Key = Insert ? Funciones.GenerateId() : TaskListInfo.Key;
                        // For a found row this assignment changes nothing, because the search
                        // already matched on TaskListKey.
                        DR.TaskListKey = TaskKey;
                        DR.TaskKey = TaskListInfo.TaskKey;
                        DR.EndEdit();

                        if (Insert)
                        {
                            // Only new rows are added, since found rows are already in the table.
                            // Nothing is saved here; InsertTask and UpdateTask save afterwards.
                            Configuration.TaskGroup.Rows.Add(DR);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception($"InsertTaskList: {ex.Message}");
            }
        }

        /// <summary>
        /// Deletes tasks from a task list
        /// </summary>
        /// <param name="TaskKey"></param>
        /// <param name="TaskList"></param>
        /// <returns></returns>
        public void DeleteTaskList(string TaskKey, List<CLS_Task_Info.CLS_TaskList_Info> TaskList)
        {
            try
            {
                //When there is a task list key
                if (!string.IsNullOrWhiteSpace(TaskKey) && Configuration.TaskGroup.Rows.Count > 0)
                {
                    // Every link row filed under this list key is a candidate for removal.
                    var Rows = Configuration.TaskGroup.Select($"{nameof(DS_Configuration.TaskGroupRow.TaskListKey)}='{EscapeFilterValue(TaskKey)}'") as DS_Configuration.TaskGroupRow[];
                    if (Rows != null && Rows.Length > 0)
                    {
                        // Select returned a separate array, so removing rows during this loop does
                        // not disturb the iteration.
                        foreach (var iTask in Rows)
                        {
                            //When there is not a list of task to execute or the task is not part of the list, then is removed
                            if (TaskList == null || TaskList.Count <= 0 || TaskList.Find(x => !string.IsNullOrEmpty(x.Key) && x.Key.Equals(iTask.Key, StringComparison.OrdinalIgnoreCase)) == null)
                            {
                                // A row is kept only when some list item has a non-empty Key equal
                                // to the row's Key, compared without regard to case. A null or
                                // empty list removes every link of this task list. The change
                                // stays in memory until a save.
                                Configuration.TaskGroup.RemoveTaskGroupRow(iTask);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception($"DeleteTaskList: {ex.Message}");
            }
        }

        #endregion Task

        #region Mail Config

        /// <summary>
        /// Gets the Mail configuration entity info
        /// </summary>
        /// <param name="EmailConfigRow"></param>
        /// <returns></returns>
        public CLS_EmailConfig_Info GetEntityMailConfig(DS_Configuration.EmailConfigRow EmailConfigRow)
        {
            try
            {
                var EmailConfigInfo = new CLS_EmailConfig_Info();
                // Key is read without a null check; the other columns are copied only when set.
                EmailConfigInfo.Key = EmailConfigRow.Key;

                if (!EmailConfigRow.IsServerNull())
                {
                    EmailConfigInfo.Server = EmailConfigRow.Server;
                }

                if (!EmailConfigRow.IsPortNull())
                {
                    EmailConfigInfo.Port = EmailConfigRow.Port;
                }

                if (!EmailConfigRow.IsLoginNull())
                {
                    EmailConfigInfo.Login = EmailConfigRow.Login;
                }

                if (!EmailConfigRow.IsPasswordNull())
                {
                    // Only null is checked before Decrypt. Unlike the task secrets, an empty
                    // stored password is still passed to Decrypt.
                    EmailConfigInfo.Password = CLS_Encryption.Decrypt(EmailConfigRow.Password);
                }

                if (!EmailConfigRow.IsEnableSSLNull())
                {
                    EmailConfigInfo.EnableSSL = EmailConfigRow.EnableSSL;
                }

                return EmailConfigInfo;
            }
            catch (Exception ex)
            {
                throw new Exception($"GetEntityMailConfig: {ex.Message}");
            }
        }

        /// <summary>
        /// Gets the mail configuration entity info
        /// </summary>
        /// <returns></returns>
        public CLS_EmailConfig_Info GetEntityMailConfig()
        {
            try
            {
                // Only the first EmailConfig row is read. Its mapping repeats the row overload of
                // this method step by step.
                if (Configuration.EmailConfig.Rows.Count > 0)
                {
                    //There is just one row
                    var EmailConfigRow = Configuration.EmailConfig.Rows[0] as DS_Configuration.EmailConfigRow;
                    var EmailConfigInfo = new CLS_EmailConfig_Info();
                    EmailConfigInfo.Key = EmailConfigRow.Key;

                    if (!EmailConfigRow.IsServerNull())
                    {
                        EmailConfigInfo.Server = EmailConfigRow.Server;
                    }

                    if (!EmailConfigRow.IsPortNull())
                    {
                        EmailConfigInfo.Port = EmailConfigRow.Port;
                    }

                    if (!EmailConfigRow.IsLoginNull())
                    {
                        EmailConfigInfo.Login = EmailConfigRow.Login;
                    }

                    if (!EmailConfigRow.IsPasswordNull())
                    {
                        EmailConfigInfo.Password = CLS_Encryption.Decrypt(EmailConfigRow.Password);
                    }

                    if (!EmailConfigRow.IsEnableSSLNull())
                    {
                        EmailConfigInfo.EnableSSL = EmailConfigRow.EnableSSL;
                    }

                    return EmailConfigInfo;
                }

                // Null when no mail settings have been stored yet.
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception($"GetEntityMailConfig: {ex.Message}");
            }
        }

        /// <summary>
        /// Inserts the configuration to send mails
        /// </summary>
        /// <param name="EmailConfigInfo"></param>
        /// <returns></returns>
        public string InsertMailConfig(CLS_EmailConfig_Info EmailConfigInfo)
        {
            try
            {
                //Gets the row to insert
                var DR = Configuration.EmailConfig.NewRow() as DS_Configuration.EmailConfigRow;
                DR.BeginEdit();
                // Each call adds a row with a fresh key and does not look for an existing one.
                // Repeated inserts therefore leave several rows, while GetEntityMailConfig() reads
                // only the first.
                DR.Key = Funciones.GenerateId();
                DR.Server = EmailConfigInfo.Server;
                DR.Port = EmailConfigInfo.Port;
                DR.Login = EmailConfigInfo.Login;
                // The password is encrypted whatever its value, unlike task secrets, which are
                // skipped when empty.
                DR.Password = CLS_Encryption.Encrypt(EmailConfigInfo.Password);
                DR.EnableSSL = EmailConfigInfo.EnableSSL;
                DR.EndEdit();

                //Saves the data
                Configuration.EmailConfig.Rows.Add(DR);

                //Save de XML
                SaveConfiguration();

                return DR.Key;
            }
            catch (Exception ex)
            {
                throw new Exception($"InsertMailConfig: {ex.Message}");
            }
        }

        /// <summary>
        /// Updates the configuration to send mails
        /// </summary>
        /// <param name="EmailConfigInfo"></param>
        /// <returns></returns>
        public string UpdateMailConfig(CLS_EmailConfig_Info EmailConfigInfo)
        {
            try
            {
                // EmailConfigInfo.Key selects the row. An unknown key returns null without saving.
                var Rows = Configuration.EmailConfig.Select($"{nameof(DS_Configuration.EmailConfigRow.Key)}='{EscapeFilterValue(EmailConfigInfo.Key)}'");
                if (Rows != null && Rows.Length > 0)
                {
                    //Gets the row to update
                    var DR = Rows[0] as DS_Configuration.EmailConfigRow;

                    //Updates the values
                    DR.BeginEdit();
                    DR.Server = EmailConfigInfo.Server;
                    DR.Port = EmailConfigInfo.Port;
                    DR.Login = EmailConfigInfo.Login;
                    // The password is always re-encrypted from the entity, so the full password
                    // must be supplied on every update.
                    DR.Password = CLS_Encryption.Encrypt(EmailConfigInfo.Password);
                    DR.EnableSSL = EmailConfigInfo.EnableSSL;
                    DR.EndEdit();

                    //Save de XML
                    SaveConfiguration();

                    return DR.Key;
                }

                return null;
            }
            catch (Exception ex)
            {
                throw new Exception($"UpdateMailConfig: {ex.Message}");
            }
        }

        /// <summary>
        /// Deletes the configuration to send mails
        /// </summary>
        /// <param name="EmailConfigKey"></param>
        /// <returns></returns>
        public bool DeleteMailConfig(string EmailConfigKey)
        {
            try
            {
                // Only the first row with the key is removed, and a save follows only when a row
                // was found.
                var Rows = Configuration.EmailConfig.Select($"{nameof(DS_Configuration.EmailConfigRow.Key)}='{EscapeFilterValue(EmailConfigKey)}'");
                if (Rows != null && Rows.Length > 0)
                {
                    //Gets the row to Delete
                    var DR = Rows[0] as DS_Configuration.EmailConfigRow;

                    //Deletes the row
                    Configuration.EmailConfig.RemoveEmailConfigRow(DR);

                    //Save de XML
                    SaveConfiguration();

                    return true;
                }

                return false;
            }
            catch (Exception ex)
            {
                throw new Exception($"DeleteMailConfig: {ex.Message}");
            }
        }

        #endregion Mail Config

        #region Email Template

        /// <summary>
        /// Gets the email template entity info
        /// </summary>
        /// <param name="EmailTemplateRow"></param>
        /// <returns></returns>
        public CLS_EmailTemplate_Info GetEntityEmailTemplate(DS_Configuration.EmailTemplateRow EmailTemplateRow)
        {
            try
            {
                var EmailTemplateInfo = new CLS_EmailTemplate_Info();
                // Key is read directly. It is also used to find the template's body file.
                EmailTemplateInfo.Key = EmailTemplateRow.Key;

                if (!EmailTemplateRow.IsReceiversNull())
                {
                    EmailTemplateInfo.Receivers = EmailTemplateRow.Receivers;
                }

                if (!EmailTemplateRow.IsCCNull())
                {
                    EmailTemplateInfo.CC = EmailTemplateRow.CC;
                }

                if (!EmailTemplateRow.IsSubjectNull())
                {
                    EmailTemplateInfo.Subject = EmailTemplateRow.Subject;
                }

                //Gets the content of the template from the email body file
                EmailTemplateInfo.Body = LoadEmailBody(EmailTemplateRow.Key);

                // Body was loaded from the .html file named after the row key, not from the XML.
                // It is null when that file is missing, and a missing file is not treated as an
                // error.
                return EmailTemplateInfo;
            }
            catch (Exception ex)
            {
                throw new Exception($"GetEntityEmailTemplate: {ex.Message}");
            }
        }

        /// <summary>
        /// Gets the email template entity info by key
        /// </summary>
        /// <param name="EmailTemplateKey"></param>
        /// <returns></returns>
        public CLS_EmailTemplate_Info GetEntityEmailTemplate(string EmailTemplateKey)
        {
            try
            {
                //Finds the row by key
                var Rows = Configuration.EmailTemplate.Select($"{nameof(DS_Configuration.EmailTemplateRow.Key)}='{EscapeFilterValue(EmailTemplateKey)}'") as DS_Configuration.EmailTemplateRow[];
                if (Rows != null && Rows.Length > 0)
                {
                    // Returns null when no template row has the key; a missing body file alone
                    // does not cause null.
                    return GetEntityEmailTemplate(Rows[0]);
                }

                return null;
            }
            catch (Exception ex)
            {
                throw new Exception($"GetEntityEmailTemplate: {ex.Message}");
            }
        }

        /// <summary>
        /// Inserts a new email template in the configuration file
        /// </summary>
        /// <param name="EmailTemplateInfo"></param>
        /// <returns></returns>
        public string InsertEmailTemplate(CLS_EmailTemplate_Info EmailTemplateInfo)
        {
            try
            {
                //Gets the row
                var DR = Configuration.EmailTemplate.NewRow() as DS_Configuration.EmailTemplateRow;
                // Edit mode is opened before the inner try, so CancelEdit there can discard the
                // pending field values if a later step throws.
                DR.BeginEdit();

                try
                {
                    DR.Key = Funciones.GenerateId();
                    DR.Receivers = EmailTemplateInfo.Receivers;
                    DR.CC = EmailTemplateInfo.CC;
                    DR.Subject = EmailTemplateInfo.Subject;
                    // The body file is written before EndEdit, before the row is added and before
                    // the XML is saved. If this write fails, the row is never added.
                    SaveEmailBody(DR.Key, EmailTemplateInfo.Body);
                    DR.EndEdit();

                    //Saves the data
                    Configuration.EmailTemplate.Rows.Add(DR);

                    //Save de XML
                    SaveConfiguration();

                    return DR.Key;
                }
                catch (Exception ex)
                {
                    // Reached for failures in the body write, the row add or the save. The outer
                    // catch then adds the "InsertEmailTemplate:" prefix to the message.
                    DR.CancelEdit();
                    throw ex;
                }
            }
            catch (Exception ex)
            {
                throw new Exception($"InsertEmailTemplate: {ex.Message}");
            }
        }

        /// <summary>
        /// Updates an email template in the configuration file
        /// </summary>
        /// <param name="EmailTemplateInfo"></param>
        /// <returns></returns>
        public string UpdateEmailTemplate(CLS_EmailTemplate_Info EmailTemplateInfo)
        {
            try
            {
                var Rows = Configuration.EmailTemplate.Select($"{nameof(DS_Configuration.EmailTemplateRow.Key)}='{EscapeFilterValue(EmailTemplateInfo.Key)}'");
                if (Rows != null && Rows.Length > 0)
                {
                    var DR = Rows[0] as DS_Configuration.EmailTemplateRow;
                    // Editing the row found in the table. The key stays the same, so the same body
                    // file name is reused.
                    DR.BeginEdit();

                    try
                    {
                        DR.Receivers = EmailTemplateInfo.Receivers;
                        DR.CC = EmailTemplateInfo.CC;
                        DR.Subject = EmailTemplateInfo.Subject;
                        // The body file is overwritten in place under the template's existing key,
                        // before EndEdit and before the XML save.
                        SaveEmailBody(EmailTemplateInfo.Key, EmailTemplateInfo.Body);
                        DR.EndEdit();

                        //Save de XML
                        SaveConfiguration();

                        return DR.Key;
                    }
                    catch (Exception ex)
                    {
                        // When a step before EndEdit fails, CancelEdit returns Receivers, CC and
                        // Subject to their values from before BeginEdit.
                        DR.CancelEdit();
                        throw ex;
                    }
                }

                // Null when no template has the key. No body file is written in that case.
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception($"UpdateEmailTemplate: {ex.Message}");
            }
        }

        /// <summary>
        /// Deletes an email template from the configuration file
        /// </summary>
        /// <param name="EmailTemplateKey"></param>
        /// <returns></returns>
        public bool DeletEmailTemplate(string EmailTemplateKey)
        {
            try
            {
                var Rows = Configuration.EmailTemplate.Select($"{nameof(DS_Configuration.EmailTemplateRow.Key)}='{EscapeFilterValue(EmailTemplateKey)}'");
                // Only the XML row is removed; the .html body file that SaveEmailBody wrote under
                // EMAIL_TEMPLATES is not touched here.
                if (Rows != null && Rows.Length > 0)
                {
                    //Gets the row to update
                    var DR = Rows[0] as DS_Configuration.EmailTemplateRow;

                    //Deletes the row
                    Configuration.EmailTemplate.RemoveEmailTemplateRow(DR);

                    //Save de XML
                    SaveConfiguration();

                    return true;
                }

                return false;
            }
            catch (Exception ex)
            {
                throw new Exception($"DeletEmailTemplate: {ex.Message}");
            }
        }

        /// <summary>
        /// Saves the email body in a file
        /// </summary>
        /// <param name="EmailTemplateKey"></param>
        /// <param name="EmailBody"></param>
        /// <returns></returns>
        public void SaveEmailBody(string EmailTemplateKey, string EmailBody)
        {
            //When the email template key is empty or null, it's not necessary save the email body
            if (string.IsNullOrWhiteSpace(EmailTemplateKey))
            {
                // No file is written and no error is raised when the key is blank.
                return;
            }

            //When ConfigurationPath is empty or null
            if (string.IsNullOrWhiteSpace(ConfigurationPath))
            {
                throw new Exception("No se recibió la ruta de la configuración.");
            }

            //Gets the folder path and when it doesn't exist is created
            var FolderPath = Path.Combine(ConfigurationPath, "EMAIL_TEMPLATES");
            // The EMAIL_TEMPLATES subfolder is created on first use, separately from the
            // configuration XML.
            if (!Directory.Exists(FolderPath))
            {
                // The file name is the trimmed key plus .html, so a key of " T1 " is stored as
                // EMAIL_TEMPLATES/T1.html. LoadEmailBody builds the same path, so the two methods
                // must stay in step.
                Directory.CreateDirectory(FolderPath);
            }

            //File path
            var FilePath = Path.Combine(FolderPath, $"{EmailTemplateKey.Trim()}.html");

            //Saves the file
            Funciones.FileWriteAllText(FilePath, EmailBody, 10000d);
        }

        /// <summary>
        /// Loads the email body
        /// </summary>
        /// <param name="EmailTemplateKey"></param>
        /// <returns></returns>
        public string LoadEmailBody(string EmailTemplateKey)
        {
            //When the email template key is empty or null, there is no email body to load
            if (string.IsNullOrWhiteSpace(EmailTemplateKey))
            {
                // A blank key has no file, so null is returned without touching the disk.
                return null;
            }

            //When ConfigurationPath is empty or null
            if (string.IsNullOrWhiteSpace(ConfigurationPath))
            {
                throw new Exception("No se recibió la ruta de la configuración.");
            }

            //Gets the file path
            var FilePath = Path.Combine(Path.Combine(ConfigurationPath, "EMAIL_TEMPLATES"), $"{EmailTemplateKey.Trim()}.html");
            // This is the same trimmed-key path that SaveEmailBody writes. A missing file yields
            // null rather than an error.
            if (File.Exists(FilePath))
            {
                // Read through Funciones with the same 10000d argument used for the configuration
                // file.
                return Funciones.FileReadAllText(FilePath, 10000d);
            }

            return null;
        }

        #endregion Email Template

        #region Scheduled Task

        /// <summary>
        /// Gets the entity information of a scheduled task
        /// </summary>
        /// <param name="ScheduledTaskRow"></param>
        /// <returns></returns>
        public CLS_ScheduledTask_Info GetEntityScheduledTask(DS_Configuration.ScheduledTaskRow ScheduledTaskRow)
        {
            try
            {
                var ScheduledTaskInfo = new CLS_ScheduledTask_Info();
                ScheduledTaskInfo.Key = ScheduledTaskRow.Key;
                // Key and Enabled are read without null checks. The remaining columns are copied
                // only when set.
                ScheduledTaskInfo.Enabled = ScheduledTaskRow.Enabled;

                if (!ScheduledTaskRow.IsTaskKeyNull())
                {
                    ScheduledTaskInfo.TaskKey = ScheduledTaskRow.TaskKey;
                }

                if (!ScheduledTaskRow.IsPeriodicityNull())
                {
                    // Periodicity is stored as an int and cast back without a range check;
                    // MonthRule below works the same way.
                    ScheduledTaskInfo.Periodicity = (Enumeradores.ePeriodicidad)ScheduledTaskRow.Periodicity;
                }

                if (!ScheduledTaskRow.IsFrequencyNull())
                {
                    ScheduledTaskInfo.Frequency = ScheduledTaskRow.Frequency;
                }

                if (!ScheduledTaskRow.IsOcurrencesNull())
                {
                    ScheduledTaskInfo.Ocurrences = ScheduledTaskRow.Ocurrences;
                }

                if (!ScheduledTaskRow.IsDateNull())
                {
                    ScheduledTaskInfo.Date = ScheduledTaskRow.Date;
                }

                if (!ScheduledTaskRow.IsTimeNull())
                {
                    ScheduledTaskInfo.Time = ScheduledTaskRow.Time;
                }

                if (!ScheduledTaskRow.IsRetriesNull())
                {
                    ScheduledTaskInfo.Retries = ScheduledTaskRow.Retries;
                }

                if (!ScheduledTaskRow.IsRetryTimeNull())
                {
                    ScheduledTaskInfo.RetryTime = ScheduledTaskRow.RetryTime;
                }

                if (!ScheduledTaskRow.IsMonitorTimeNull())
                {
                    ScheduledTaskInfo.MonitorTime = ScheduledTaskRow.MonitorTime;
                }

                if (!ScheduledTaskRow.IsDaysOfWeekNull())
                {
                    ScheduledTaskInfo.DaysOfWeek = ScheduledTaskRow.DaysOfWeek;
                }

                if (!ScheduledTaskRow.IsDaysOfMonthNull())
                {
                    ScheduledTaskInfo.DaysOfMonth = ScheduledTaskRow.DaysOfMonth;
                }

                if (!ScheduledTaskRow.IsMonthRuleNull())
                {
                    ScheduledTaskInfo.MonthRule = (Enumeradores.eReglasMensuales)ScheduledTaskRow.MonthRule;
                }

                // Conditional tasks are always loaded, as an empty list when there are none.
                ScheduledTaskInfo.ConditionalTasks = GetEntityConditionalTaskList(ScheduledTaskInfo.Key);

                return ScheduledTaskInfo;
            }
            catch (Exception ex)
            {
                throw new Exception($"GetEntityScheduledTask: {ex.Message}");
            }
        }

        /// <summary>
        /// Gets the scheduled task entity info
        /// </summary>
        /// <param name="ScheduledTaskKey"></param>
        /// <returns></returns>
        public CLS_ScheduledTask_Info GetEntityScheduledTask(string ScheduledTaskKey)
        {
            try
            {
                //Finds the row by key
                var Rows = Configuration.ScheduledTask.Select($"{nameof(DS_Configuration.ScheduledTaskRow.Key)}='{EscapeFilterValue(ScheduledTaskKey)}'") as DS_Configuration.ScheduledTaskRow[];
                if (Rows != null && Rows.Length > 0)
                {
                    // Only the first row with the key is mapped.
                    return GetEntityScheduledTask(Rows[0]);
                }

                return null;
            }
            catch (Exception ex)
            {
                throw new Exception($"GetEntityScheduledTask: {ex.Message}");
            }
        }

        /// <summary>
        /// Inserts the configuration of a scheduled task
        /// </summary>
        /// <param name="ScheduledTaskInfo"></param>
        /// <returns></returns>
        public string InsertScheduledTask(CLS_ScheduledTask_Info ScheduledTaskInfo)
        {
            try
            {
                var DR = Configuration.ScheduledTask.NewRow() as DS_Configuration.ScheduledTaskRow;
                DR.BeginEdit();
                // A new key is always generated. Enum fields are stored as their int values.
                DR.Key = Funciones.GenerateId();
                DR.TaskKey = ScheduledTaskInfo.TaskKey;
                DR.Periodicity = (int)ScheduledTaskInfo.Periodicity;
                DR.Frequency = ScheduledTaskInfo.Frequency;
                DR.Ocurrences = ScheduledTaskInfo.Ocurrences;
                DR.Date = ScheduledTaskInfo.Date;
                DR.Time = ScheduledTaskInfo.Time;
                DR.Retries = ScheduledTaskInfo.Retries;
                DR.RetryTime = ScheduledTaskInfo.RetryTime;
                DR.MonitorTime = ScheduledTaskInfo.MonitorTime;
                DR.DaysOfWeek = ScheduledTaskInfo.DaysOfWeek;
                DR.DaysOfMonth = ScheduledTaskInfo.DaysOfMonth;
                DR.MonthRule = (int)ScheduledTaskInfo.MonthRule;
                DR.Enabled = ScheduledTaskInfo.Enabled;
                DR.EndEdit();

                Configuration.ScheduledTask.Rows.Add(DR);

                // Condition rows are filed under the new key before the single save, so the
                // scheduled task and its conditions reach the file together.
                InsertConditionalTaskList(DR.Key, ScheduledTaskInfo.ConditionalTasks);

                SaveConfiguration();

                // The entity is not updated with the new key, so the caller must keep this return
                // value.
                return DR.Key;
            }
            catch (Exception ex)
            {
                throw new Exception($"InsertScheduledTask: {ex.Message}");
            }
        }

        /// <summary>
        /// Updates the configuration of a scheduled task
        /// </summary>
        /// <param name="ScheduledTaskInfo"></param>
        /// <returns></returns>
        public string UpdateScheduledTask(CLS_ScheduledTask_Info ScheduledTaskInfo)
        {
            try
            {
                var Rows = Configuration.ScheduledTask.Select($"{nameof(DS_Configuration.ScheduledTaskRow.Key)}='{EscapeFilterValue(ScheduledTaskInfo.Key)}'") as DS_Configuration.ScheduledTaskRow[];
                if (Rows != null && Rows.Length > 0)
                {
                    var DR = Rows[0];
                    DR.BeginEdit();
                    // Every column except Key is overwritten, Enabled included.
                    DR.TaskKey = ScheduledTaskInfo.TaskKey;
                    DR.Periodicity = (int)ScheduledTaskInfo.Periodicity;
                    DR.Frequency = ScheduledTaskInfo.Frequency;
                    DR.Ocurrences = ScheduledTaskInfo.Ocurrences;
                    DR.Date = ScheduledTaskInfo.Date;
                    DR.Time = ScheduledTaskInfo.Time;
                    DR.Retries = ScheduledTaskInfo.Retries;
                    DR.RetryTime = ScheduledTaskInfo.RetryTime;
                    DR.MonitorTime = ScheduledTaskInfo.MonitorTime;
                    DR.DaysOfWeek = ScheduledTaskInfo.DaysOfWeek;
                    DR.DaysOfMonth = ScheduledTaskInfo.DaysOfMonth;
                    DR.MonthRule = (int)ScheduledTaskInfo.MonthRule;
                    DR.Enabled = ScheduledTaskInfo.Enabled;
                    DR.EndEdit();

                    // Conditions are replaced wholesale. All rows for this scheduled task are
                    // removed and the entity's list is added again with new keys, so condition
                    // keys change on every update. A null or empty ConditionalTasks list leaves no
                    // conditions.
                    DeleteConditionalTasks(ScheduledTaskInfo.Key);
                    InsertConditionalTaskList(ScheduledTaskInfo.Key, ScheduledTaskInfo.ConditionalTasks);

                    //Saves the data
                    SaveConfiguration();

                    return DR.Key;
                }

                // Null when no scheduled task has the key. Nothing is saved in that case.
                return null;
            }
            catch (Exception ex)
            {
                throw new Exception($"UpdateScheduledTask: {ex.Message}");
            }
        }

        /// <summary>
        /// Deletes the configuration of a scheduled task
        /// </summary>
        /// <param name="ScheduledTaskKey"></param>
        /// <returns></returns>
        public bool DeleteScheduledTask(string ScheduledTaskKey)
        {
            try
            {
                var Rows = Configuration.ScheduledTask.Select($"{nameof(DS_Configuration.ScheduledTaskRow.Key)}='{EscapeFilterValue(ScheduledTaskKey)}'") as DS_Configuration.ScheduledTaskRow[];
                if (Rows != null && Rows.Length > 0)
                {
                    // The scheduled task row is removed first, then its condition rows, and one
                    // save writes both removals.
                    Configuration.ScheduledTask.RemoveScheduledTaskRow(Rows[0]);
                    DeleteConditionalTasks(ScheduledTaskKey);
                    SaveConfiguration();
                    return true;
                }

                return false;
            }
            catch (Exception ex)
            {
                throw new Exception($"DeleteScheduledTask: {ex.Message}");
            }
        }

        /// <summary>
        /// Enables a task to be executed.
        /// </summary>
        /// <param name="ScheduledTaskKey"></param>
        /// <param name="Enabled"></param>
        /// <returns></returns>
        public bool EnableScheduledTask(string ScheduledTaskKey, bool Enabled)
        {
            try
            {
                var Rows = Configuration.ScheduledTask.Select($"{nameof(DS_Configuration.ScheduledTaskRow.Key)}='{EscapeFilterValue(ScheduledTaskKey)}'") as DS_Configuration.ScheduledTaskRow[];
                if (Rows != null && Rows.Length > 0)
                {
                    var DR = Rows[0];
                    DR.BeginEdit();
                    // Only Enabled changes; the rest of the row and its conditions are left
                    // untouched.
                    DR.Enabled = Enabled;
                    DR.EndEdit();
                    SaveConfiguration();
                    return true;
                }

                return false;
            }
            catch (Exception ex)
            {
                // Unlike the other methods, the message is rethrown without a method-name prefix.
                throw new Exception(ex.Message);
            }
        }

        /// <summary>
        /// Inserts a list of task to be executed in the configuration file
        /// </summary>
        /// <param name="ScheduledTaskKey"></param>
        /// <param name="ConditionalTaskList"></param>
        /// <returns></returns>
        public void InsertConditionalTaskList(string ScheduledTaskKey, List<CLS_ConditionalTask_Info> ConditionalTaskList)
        {
            try
            {
                //List of tasks to execute
                if (!string.IsNullOrWhiteSpace(ScheduledTaskKey) && ConditionalTaskList != null && ConditionalTaskList.Count > 0)
                {
                    //Insert all tasks in the list
                    foreach (var ConditionalTaskInfo in ConditionalTaskList)
                    {
                        // A null or empty list, or a blank key, does nothing. Fields are set on
                        // the detached row without BeginEdit, and AddConditionalTasksRow attaches
                        // it to the table.
                        var DR = Configuration.ConditionalTasks.NewRow() as DS_Configuration.ConditionalTasksRow;
                        // Each item gets a new key; any Key already on the item is not used.
                        DR.Key = Funciones.GenerateId();
                        DR.ScheduledTaskKey = ScheduledTaskKey;
                        DR.ConditionalTaskKey = ConditionalTaskInfo.ConditionalTaskKey;
                        DR.TaskListItemKey = ConditionalTaskInfo.TaskListItemKey;
                        // Condition is stored as the int value of its enum.
                        DR.Condition = (int)ConditionalTaskInfo.Condition;

                        // Nothing is saved here. InsertScheduledTask and UpdateScheduledTask save
                        // after this call.
                        Configuration.ConditionalTasks.AddConditionalTasksRow(DR);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception($"InsertConditionalTaskList: {ex.Message}");
            }
        }

        /// <summary>
        /// Gets the entity info of a task to be executed conditionally
        /// </summary>
        /// <param name="ConditionalTaskRow"></param>
        /// <returns></returns>
        public CLS_ConditionalTask_Info GetEntityConditionalTasks(DS_Configuration.ConditionalTasksRow ConditionalTaskRow)
        {
            try
            {
                var ConditionalTaskInfo = new CLS_ConditionalTask_Info();
                // Key is read directly; the other columns are copied only when set.
                ConditionalTaskInfo.Key = ConditionalTaskRow.Key;

                if (!ConditionalTaskRow.IsScheduledTaskKeyNull())
                {
                    ConditionalTaskInfo.ScheduledTaskKey = ConditionalTaskRow.ScheduledTaskKey;
                }

                if (!ConditionalTaskRow.IsConditionalTaskKeyNull())
                {
                    ConditionalTaskInfo.ConditionalTaskKey = ConditionalTaskRow.ConditionalTaskKey;
                }

                if (!ConditionalTaskRow.IsTaskListItemKeyNull())
                {
                    ConditionalTaskInfo.TaskListItemKey = ConditionalTaskRow.TaskListItemKey;
                }

                if (!ConditionalTaskRow.IsConditionNull())
                {
                    // The stored int is cast to eTaskStatus without a range check.
                    ConditionalTaskInfo.Condition = (Enumeradores.eTaskStatus)ConditionalTaskRow.Condition;
                }

                return ConditionalTaskInfo;
            }
            catch (Exception ex)
            {
                throw new Exception($"GetEntityConditionalTasks: {ex.Message}");
            }
        }

        /// <summary>
        /// Gets the entity info of a list of task to be executed conditionally
        /// </summary>
        /// <param name="ScheduledTaskKey"></param>
        /// <returns></returns>
        public List<CLS_ConditionalTask_Info> GetEntityConditionalTaskList(string ScheduledTaskKey)
        {
            try
            {
                // A null key becomes the filter ScheduledTaskKey='' through EscapeFilterValue, so
                // it matches only rows with an empty key.
                var Rows = Configuration.ConditionalTasks.Select($"{nameof(DS_Configuration.ConditionalTasksRow.ScheduledTaskKey)}='{EscapeFilterValue(ScheduledTaskKey)}'") as DS_Configuration.ConditionalTasksRow[];
                var Items = new List<CLS_ConditionalTask_Info>();

                if (Rows != null && Rows.Length > 0)
                {
                    foreach (var DR in Rows)
                    {
                        Items.Add(GetEntityConditionalTasks(DR));
                    }
                }

                // Never null; the list is empty when no conditions match.
                return Items;
            }
            catch (Exception ex)
            {
                throw new Exception($"GetEntityConditionalTaskList: {ex.Message}");
            }
        }

        /// <summary>
        /// Deletes the tasks assoaciated to a scheduled task
        /// </summary>
        /// <param name="ScheduledTaskKey"></param>
        /// <returns></returns>
        public bool DeleteConditionalTasks(string ScheduledTaskKey)
        {
            try
            {
                var Rows = Configuration.ConditionalTasks.Select($"{nameof(DS_Configuration.ConditionalTasksRow.ScheduledTaskKey)}='{EscapeFilterValue(ScheduledTaskKey)}'") as DS_Configuration.ConditionalTasksRow[];
                if (Rows != null && Rows.Length > 0)
                {
                    //Deletes the rows
                    foreach (var DR in Rows)
                    {
                        // Select returned a separate array, so removing rows inside this loop is
                        // fine.
                        Configuration.ConditionalTasks.RemoveConditionalTasksRow(DR);
                    }
                }

                // Returns true whether or not any row was removed. Nothing is saved here, so
                // callers must save afterwards.
                return true;
            }
            catch (Exception ex)
            {
                throw new Exception($"DeleteConditionalTasks: {ex.Message}");
            }
        }

        #endregion Scheduled Task

        #region General configuration

        /// <summary>
        /// Gets the general configuration entity info
        /// </summary>
        /// <param name="GeneralConfigRow"></param>
        /// <returns></returns>
        public CLS_GeneralConfig_Info GetEntityGeneralConfig(DS_Configuration.GeneralConfigRow GeneralConfigRow)
        {
            try
            {
                var GeneralConfigInfo = new CLS_GeneralConfig_Info();
                // ServicePort, ClientHostName, ClientPort and IsMonitorable are read without null
                // checks. Only WinUser and ClientAlias are guarded.
                GeneralConfigInfo.ServicePort = GeneralConfigRow.ServicePort;
                GeneralConfigInfo.ClientHostName = GeneralConfigRow.ClientHostName;
                GeneralConfigInfo.ClientPort = GeneralConfigRow.ClientPort;
                GeneralConfigInfo.IsMonitorable = GeneralConfigRow.IsMonitorable;

                if (!GeneralConfigRow.IsWinUserNull())
                {
                    GeneralConfigInfo.WinUser = GeneralConfigRow.WinUser;
                }

                if (!GeneralConfigRow.IsClientAliasNull())
                {
                    GeneralConfigInfo.ClientAlias = GeneralConfigRow.ClientAlias;
                }

                return GeneralConfigInfo;
            }
            catch (Exception ex)
            {
                throw new Exception($"GetEntityGeneralConfig: {ex.Message}");
            }
        }

        /// <summary>
        /// Gets the general configuration entity info
        /// </summary>
        /// <returns></returns>
        public CLS_GeneralConfig_Info GetEntityGeneralConfig()
        {
            try
            {
                // Null when no row exists. A newly created file always has the default row, but a
                // file that was read, or rewritten after a bad read, may have none.
                if (Configuration.GeneralConfig.Rows.Count <= 0)
                {
                    return null;
                }

                // Only row 0 is used; the table holds the general settings as a single row.
                return GetEntityGeneralConfig(Configuration.GeneralConfig[0]);
            }
            catch (Exception ex)
            {
                throw new Exception($"GetEntityGeneralConfig: {ex.Message}");
            }
        }

        /// <summary>
        /// Saves the values of the general configuration
        /// </summary>
        /// <param name="GeneralConfigInfo"></param>
        public void SaveGeneralConfig(CLS_GeneralConfig_Info GeneralConfigInfo)
        {
            try
            {
                // A null argument is ignored and nothing is saved.
                if (GeneralConfigInfo == null)
                {
                    return;
                }

                //When ClientHostName is null or whitespace, it's stored as empty.
                if (string.IsNullOrWhiteSpace(GeneralConfigInfo.ClientHostName))
                {
                    // This also changes the caller's own object, not just the stored value.
                    GeneralConfigInfo.ClientHostName = string.Empty;
                }

                // When the table is empty a new row is added; otherwise row 0 is overwritten.
                var Insert = Configuration.GeneralConfig.Rows.Count <= 0;
                var DR = Insert ? Configuration.GeneralConfig.NewRow() as DS_Configuration.GeneralConfigRow : Configuration.GeneralConfig[0];
                DR.BeginEdit();
                DR.ServicePort = GeneralConfigInfo.ServicePort;
                DR.ClientHostName = GeneralConfigInfo.ClientHostName;
                DR.ClientPort = GeneralConfigInfo.ClientPort;
                DR.IsMonitorable = GeneralConfigInfo.IsMonitorable;
                DR.WinUser = GeneralConfigInfo.WinUser;
                DR.ClientAlias = GeneralConfigInfo.ClientAlias;
                DR.EndEdit();

                if (Insert)
                {
                    // Only a new row needs adding; row 0 is already in the table.
                    Configuration.GeneralConfig.Rows.Add(DR);
                }

                //Save de XML
                SaveConfiguration();
            }
            catch (Exception ex)
            {
                throw new Exception($"SaveGeneralConfig: {ex.Message}");
            }
        }

        /// <summary>
        /// Verify if an application is being monitored by the service
        /// </summary>
        /// <param name="ApplicationId"></param>
        /// <param name="ApplicationAlias"></param>
        /// <returns></returns>
        public bool ApplicationIsMonitoring(string ApplicationId, string ApplicationAlias)
        {
            try
            {
                DS_Configuration.TaskRow[] Rows = null;

                // AppId is stored encrypted, so ApplicationId is encrypted and compared as
                // ciphertext. A match needs Encrypt to produce the same text as when the task was
                // saved. When an alias is given, it must also equal the task's Title exactly.
                if (string.IsNullOrWhiteSpace(ApplicationAlias))
                {
                    //Search by controller id
                    Rows = Configuration.Task.Select($"{nameof(DS_Configuration.TaskRow.AppId)}='{EscapeFilterValue(CLS_Encryption.Encrypt(ApplicationId))}'") as DS_Configuration.TaskRow[];
                }
                else
                {
                    //Search by controller id and  task alias
                    Rows = Configuration.Task.Select($"{nameof(DS_Configuration.TaskRow.AppId)}='{EscapeFilterValue(CLS_Encryption.Encrypt(ApplicationId))}' AND {nameof(DS_Configuration.TaskRow.Title)}='{EscapeFilterValue(ApplicationAlias)}'") as DS_Configuration.TaskRow[];
                }

                // Every matching task is checked until one qualifies.
                if (Rows != null && Rows.Length > 0)
                {
                    foreach (var TaskRow in Rows)
                    {
                        //Gets the scheduled tasks for the task
                        var STRows = Configuration.ScheduledTask.Select($"{nameof(DS_Configuration.ScheduledTaskRow.TaskKey)}='{EscapeFilterValue(TaskRow.Key)}'") as DS_Configuration.ScheduledTaskRow[];
                        if (STRows != null && STRows.Length > 0)
                        {
                            //Enabled tasks
                            var STList = STRows.Where(x => x.Enabled).ToList();
                            // STList is built by Where and ToList, so it is never null; the check
                            // only needs Count.
                            if (STList != null && STList.Count() > 0)
                            {
                                // True as soon as any matching task has at least one enabled
                                // scheduled task. For example, a task with one disabled and one
                                // enabled schedule counts as monitored.
                                return true;
                            }
                        }
                    }
                }

                // False when no task matches the id (and the alias, if one was given), or when
                // none of the matching tasks has an enabled schedule.
                return false;
            }
            catch (Exception ex)
            {
                throw new Exception($"ApplicationIsMonitoring: {ex.Message}");
            }
        }

        #endregion General configuration
    }
}
