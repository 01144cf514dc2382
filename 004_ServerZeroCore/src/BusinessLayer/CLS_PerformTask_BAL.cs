/*
 * Runs one configured task according to its type and turns the outcome into a log entry, handling
 * retries, chained conditional tasks and persistence around it. PerformTask is the entry point: it
 * dispatches to one Perform or Monitoring method, each of which returns a result object and
 * reports failures as ERROR status rather than throwing, then updates the schedule's execution
 * state, runs matching conditional tasks and records the entry. Task lists and conditional tasks
 * call PerformTask again on the same instance, so the result and log lists fill up across nested
 * calls, and the mail, push and notification tasks read them back. Process tasks run either on a
 * background thread with a monitoring loop that relays progress to the GUI, or on a remote client
 * whose result is polled from the socket server's stored requests.
 */
using LORVAVEX.EVRERA.BackgroundTask;
using LORVAVEX.EVRERA.BusinessLayer;
using static LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient;
using LORVAVEX.EVRERA.Common;
using ServerZeroCore.DataLayer;
using ServerZeroCore.EntityObjects;
using ServerZeroCore.Global;
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Threading.Tasks;

namespace ServerZeroCore.BusinessLayer
{
    public class CLS_PerformTask_BAL
    {
        /// <summary>
        /// Created once per instance and stamped on every log entry this instance saves. During a
        /// retry sequence it is replaced by the key stored in the execution state, so all attempts
        /// of one failing run share a key.
        /// </summary>
        private string CurrentExecutionKey = Funciones.GenerateId();
        /// <summary>
        /// Read from GeneralProperties when the instance is created, so a socket server assigned
        /// there later is not seen by this instance. Some methods check it for null before use;
        /// others call it directly.
        /// </summary>
        private CLS_SocketServer Server { get; set; } = GeneralProperties.SocketServer;
        public CLS_Configuration_BAL ConfigurationBal { get; set; }
        /// <summary>
        /// Has no initializer. PerformTask calls its SaveFile for scheduled runs, so callers must
        /// assign it before running a scheduled task.
        /// </summary>
        public CLS_Execution_BAL ExecutionBal;

        /// <summary>
        /// Every log entry built by PerformTask on this instance, in the order the entries are
        /// finished. Nested calls finish first, so a list item or conditional entry comes before
        /// the entry of the task that started it. Nothing in this class clears it.
        /// </summary>
        public List<CLS_Bitacora_Info> BitacoraListInfo = new List<CLS_Bitacora_Info>();
        /// <summary>
        /// Every result produced on this instance, added right after dispatch. The mail report and
        /// the notification fallback read it.
        /// </summary>
        public List<CLS_TaskResult_Info> TaskResultListInfo = new List<CLS_TaskResult_Info>();

        public CLS_PerformTask_BAL()
        {
            // The parameterless constructor builds its own configuration. The other constructor
            // takes the one it is given, and a null there makes PerformTask throw on its first
            // check.
            ConfigurationBal = new CLS_Configuration_BAL();
        }

        public CLS_PerformTask_BAL(CLS_Configuration_BAL ConfigurationBal)
        {
            this.ConfigurationBal = ConfigurationBal;
        }

        /// <summary>
        /// Runs TaskInfo and returns its log entry. TaskListItemKey only matters for list items and
        /// process tasks. ExecutionInfo must be non-null when ModoEjecucion is PROGRAMADO and
        /// ScheduledTaskInfo is set, because the retry bookkeeping and the state save dereference
        /// it.
        /// </summary>
        public CLS_Bitacora_Info PerformTask(CLS_Task_Info TaskInfo, CLS_ScheduledTask_Info ScheduledTaskInfo, CLS_Execution_Info ExecutionInfo, Enumeradores.eModoEjecucion ModoEjecucion, string TaskListItemKey)
        {
            if (ConfigurationBal == null)
            {
                // The configuration is needed to resolve task keys for lists and conditional tasks
                // and to read the mail settings.
                throw new Exception("No se recibió la configuración de tareas.");
            }

            // Captured before the task runs, so the result and the log entry record the start
            // time, not the finish time.
            DateTime ExecutionDate = DateTime.Now;
            CLS_TaskResult_Info TaskResultInfo = null;

            if (TaskInfo != null)
            {
                // Each branch returns a result object. A task type with no case, such as NINGUNO,
                // leaves TaskResultInfo null and falls into the unexpected-result error below.
                switch (TaskInfo.TaskType)
                {
                    case Enumeradores.eTipoTarea.EJECUTAR_APLICACION:
                        TaskResultInfo = PerformExecuteApplication(TaskInfo);
                        break;
                    case Enumeradores.eTipoTarea.LISTA_DE_TAREAS:
                        TaskResultInfo = PerformTaskList(ScheduledTaskInfo, TaskInfo, ExecutionInfo);
                        break;
                    case Enumeradores.eTipoTarea.ENVIAR_CORREO:
                        TaskResultInfo = PerformSendMail(TaskInfo);
                        break;
                    case Enumeradores.eTipoTarea.ENVIAR_NOTIFICACION_PUSH:
                        TaskResultInfo = PerformPushNotification(TaskInfo);
                        break;
                    case Enumeradores.eTipoTarea.MONITOREAR_APLICACION:
                        TaskResultInfo = MonitoringApplication(TaskInfo);
                        break;
                    case Enumeradores.eTipoTarea.MONITOREAR_BASE_DE_DATOS:
                        TaskResultInfo = MonitoringDataBaseStatus(TaskInfo);
                        break;
                    case Enumeradores.eTipoTarea.MONITOREAR_EQUIPO_EN_RED:
                        TaskResultInfo = MonitoringHostStatus(TaskInfo);
                        break;
                    case Enumeradores.eTipoTarea.EJECUTAR_PROCESO:
                        // RemoteExecution decides whether the process runs inside this server or
                        // is handed to a connected client application. Both variants receive the
                        // schedule and list item key, but only the local one uses them, to fire
                        // TIME_OUT conditionals.
                        if (TaskInfo.RemoteExecution)
                        {
                            TaskResultInfo = PerformExecuteProcess_Remote(ScheduledTaskInfo, TaskInfo, TaskListItemKey);
                        }
                        else
                        {
                            TaskResultInfo = PerformExecuteProcess(ScheduledTaskInfo, TaskInfo, TaskListItemKey);
                        }
                        break;
                    case Enumeradores.eTipoTarea.SOLICITUD_DE_NOTIFICACION:
                        // IsScheduled maps PROGRAMADO, LISTA_DE_TAREAS and CONDICIONAL to true. In
                        // those modes the notification sends only a layout table with Description
                        // SKIP instead of the collected log data.
                        TaskResultInfo = PerformNotificationRequest(TaskInfo, IsScheduled(ModoEjecucion));
                        break;
                    case Enumeradores.eTipoTarea.SOLICITUD_DE_NOTIFICACION_POR_WEB_SERVICE:
                        TaskResultInfo = PerformNotificationRequestWs(TaskInfo, IsScheduled(ModoEjecucion));
                        break;
                }
            }
            else
            {
                // A missing task, for instance a list item whose key is not in the configuration,
                // still yields a log entry. This placeholder has an empty key, and because it has
                // no result it becomes an ERROR below.
                TaskInfo = new CLS_Task_Info();
                TaskInfo.Key = string.Empty;
                TaskInfo.TaskType = Enumeradores.eTipoTarea.NINGUNO;
                TaskInfo.TaskDescription = "Tarea no encontrada";
            }

            // Covers both a missing task and an unhandled task type, so everything below can rely
            // on a non-null result.
            if (TaskResultInfo == null)
            {
                TaskResultInfo = new CLS_TaskResult_Info();
                TaskResultInfo.Status = Enumeradores.eTaskStatus.ERROR;
                TaskResultInfo.Message = "Resultado inesperado";
            }

            // These are set here rather than in the Perform methods, so every result carries the
            // task, the start time and whether a schedule was involved. The mail report lists only
            // results with HasScheduled.
            TaskResultInfo.ExecutionDate = ExecutionDate;
            TaskResultInfo.TaskInfo = TaskInfo;
            TaskResultInfo.HasScheduled = ScheduledTaskInfo != null;
            TaskResultListInfo.Add(TaskResultInfo);

            //PUEDE PROGRAMAR REINTENTO
            bool CanAddTimeOut = false;
            // Read before the counter changes below, so the log records the attempt number as it
            // was when this run started. Without execution state it is 0.
            int CurrentAttemptForBitacora = ExecutionInfo == null ? 0 : ExecutionInfo.CurrentAttempt;

            // Retry bookkeeping runs only for a direct scheduled run. List items arrive in another
            // mode and conditional tasks arrive without a schedule, so both leave the execution
            // state untouched and unsaved.
            if (ModoEjecucion == Enumeradores.eModoEjecucion.PROGRAMADO && ScheduledTaskInfo != null)
            {
                try
                {
                    if (ExecutedSuccessfully(TaskResultInfo.Status))
                    {
                        // At this point CurrentAttempt still holds the count of earlier failures.
                        // Once it exceeds Retries + 1, the success is reported as RETRY_OK.
                        // Example with Retries 3: after four failures the counter is 4, which is
                        // not above 4, so the status stays OK; after five failures it is 5 and the
                        // status becomes RETRY_OK.
                        if (ExecutionInfo.CurrentAttempt > ScheduledTaskInfo.Retries + 1)
                        {
                            //ULTIMO ESTATUS ES OK, PERO YA REINTENTO
                            TaskResultInfo.Status = Enumeradores.eTaskStatus.RETRY_OK;
                        }

                        // A success lets status-matched conditionals run. Resetting the counter
                        // makes the next failure start a new sequence with a fresh key through the
                        // zero-attempt branch below.
                        CanAddTimeOut = true;
                        ExecutionInfo.CurrentAttempt = 0;
                        ExecutionInfo.LastExecutionKey = CurrentExecutionKey;
                    }
                    else
                    {
                        // A counter above zero means this run is itself a retry. The mode is
                        // switched to REINTENTO, and that is what the conditional selection and
                        // the log entry below see.
                        if (ExecutionInfo.CurrentAttempt > 0)
                        {
                            ModoEjecucion = Enumeradores.eModoEjecucion.REINTENTO;

                            // Uses the counter before this run increments it. With Retries 3, runs
                            // that find it at 1 or 2 do not fire status-matched conditionals; the
                            // run that finds 3 does, then 6, 9 and so on. With Retries 0 or less
                            // every failed retry fires, and that test comes first, so the modulo
                            // is not reached with a zero divisor.
                            if (ScheduledTaskInfo.Retries <= 0 || ExecutionInfo.CurrentAttempt % ScheduledTaskInfo.Retries == 0)
                            {
                                CanAddTimeOut = true;
                            }

                            // If the stored key is blank, this instance's key is stored. Otherwise
                            // this instance adopts the stored key, so retries log under the key
                            // saved by the first failure of the sequence.
                            if (string.IsNullOrWhiteSpace(ExecutionInfo.LastExecutionKey))
                            {
                                ExecutionInfo.LastExecutionKey = CurrentExecutionKey;
                            }
                            else
                            {
                                CurrentExecutionKey = ExecutionInfo.LastExecutionKey;
                            }
                        }
                        else
                        {
                            // First failure of a sequence: this run's key becomes the sequence
                            // key. Conditionals fire at once only when no retries are configured.
                            ExecutionInfo.LastExecutionKey = CurrentExecutionKey;
                            if (ScheduledTaskInfo.Retries <= 0)
                            {
                                CanAddTimeOut = true;
                            }
                        }

                        // Incremented on every failure. The next run reads this value as its
                        // attempt number and for the divisor test above.
                        ExecutionInfo.CurrentAttempt += 1;
                    }

                    if (ExecutedSuccessfully(TaskResultInfo.Status))
                    {
                        // RETRY_OK also counts as success, so a recovered retry sequence adds one
                        // occurrence.
                        ExecutionInfo.Ocurrences += 1;
                    }

                    ExecutionInfo.HasLastExecution = true;
                }
                catch (Exception ex)
                {
                    // Bookkeeping errors are only logged. The state is still marked idle and saved
                    // below.
                    Funciones.Log(string.Format("PerformTask: {0}", ex.Message), EventLogEntryType.Error, 0);
                }

                ExecutionInfo.Executing = false;
                // Persists the updated counter, key and Executing flag through ExecutionBal, which
                // the caller must have assigned.
                ExecutionBal.SaveFile(ExecutionInfo);
            }

            // Includes runs switched to REINTENTO above. Only conditionals without a list item key
            // belong to the task itself. TIME_OUT conditionals are left out here because the local
            // process path fires them when its wait expires.
            if (ModoEjecucion == Enumeradores.eModoEjecucion.PROGRAMADO || ModoEjecucion == Enumeradores.eModoEjecucion.REINTENTO)
            {
                if (ScheduledTaskInfo != null && ScheduledTaskInfo.ConditionalTasks != null && ScheduledTaskInfo.ConditionalTasks.Count > 0)
                {
                    List<CLS_ConditionalTask_Info> ConditionalTasks = ScheduledTaskInfo.ConditionalTasks.FindAll(x => string.IsNullOrWhiteSpace(x.TaskListItemKey));

                    if (ConditionalTasks != null && ConditionalTasks.Count > 0)
                    {
                        foreach (CLS_ConditionalTask_Info ConditionalTaskInfo in ConditionalTasks.Where(x => x.Condition != Enumeradores.eTaskStatus.TIME_OUT))
                        {
                            // A condition equal to the enum's default value runs whatever the
                            // outcome. Any other condition must equal the final status and also
                            // pass the CanAddTimeOut gate, so during retries it fires only on the
                            // attempts computed above.
                            if (ConditionalTaskInfo.Condition == default(Enumeradores.eTaskStatus) || (CanAddTimeOut && TaskResultInfo.Status == ConditionalTaskInfo.Condition))
                            {
                                PerformConditionalTask(ConditionalTaskInfo, ExecutionInfo);
                            }
                        }
                    }
                }
            }

            // List item runs select conditionals tied to this item's key, compared
            // case-insensitively. They skip the retry gate, so a matching status is enough.
            if (ModoEjecucion == Enumeradores.eModoEjecucion.LISTA_DE_TAREAS)
            {
                if (ScheduledTaskInfo != null && ScheduledTaskInfo.ConditionalTasks != null && ScheduledTaskInfo.ConditionalTasks.Count > 0)
                {
                    List<CLS_ConditionalTask_Info> ConditionalTasks = ScheduledTaskInfo.ConditionalTasks.FindAll(x => !string.IsNullOrWhiteSpace(x.TaskListItemKey) && !string.IsNullOrWhiteSpace(TaskListItemKey) && x.TaskListItemKey.Equals(TaskListItemKey, StringComparison.OrdinalIgnoreCase));

                    if (ConditionalTasks != null && ConditionalTasks.Count > 0)
                    {
                        foreach (CLS_ConditionalTask_Info ConditionalTaskInfo in ConditionalTasks.Where(x => x.Condition != Enumeradores.eTaskStatus.TIME_OUT))
                        {
                            if (ConditionalTaskInfo.Condition == default(Enumeradores.eTaskStatus) || TaskResultInfo.Status == ConditionalTaskInfo.Condition)
                            {
                                PerformConditionalTask(ConditionalTaskInfo, ExecutionInfo);
                            }
                        }
                    }
                }
            }

            CLS_Bitacora_Info BitacoraInfo = new CLS_Bitacora_Info();
            // Data holds the task's raw payload; for a local process this is the JSON of the
            // assembly's response, which GetNotificationRequest later parses.
            BitacoraInfo.Data = TaskResultInfo.Data;

            try
            {
                if (ScheduledTaskInfo != null)
                {
                    BitacoraInfo.ScheduledTaskKey = ScheduledTaskInfo.Key;
                    BitacoraInfo.Periodicity = Enumeradores.Name(ScheduledTaskInfo.Periodicity);
                }

                // Records REINTENTO when the run was switched to it above.
                BitacoraInfo.ExecutingMode = Enum.GetName(ModoEjecucion.GetType(), ModoEjecucion);
                BitacoraInfo.TaskKey = TaskInfo.Key;
                BitacoraInfo.TaskType = Enumeradores.Name(TaskInfo.TaskType);
                BitacoraInfo.Description = TaskInfo.TaskDescription;
                BitacoraInfo.ExecutionDate = ExecutionDate;

                // Success uses the same check as the retry logic, so RETRY_OK is recorded as a
                // success.
                BitacoraInfo.Status = Funciones.GetStatusDescription(TaskResultInfo.Status, TaskInfo.TaskType);
                BitacoraInfo.Success = ExecutedSuccessfully(TaskResultInfo.Status);

                BitacoraInfo.Message = TaskResultInfo.Message;
                BitacoraInfo.ExecutionKey = CurrentExecutionKey;
                BitacoraInfo.AttemptNumber = CurrentAttemptForBitacora;
                BitacoraInfo.StatusId = (int)TaskResultInfo.Status;

                //BINNACLE
                BitacoraListInfo.Add(BitacoraInfo);

                // Only these modes write to the store. List items and conditional tasks only add
                // their entries to the list; the top-level run then saves the whole list,
                // overwriting each entry's key with its own, so nested work is grouped under the
                // parent's execution key. The loop does not skip entries already saved by an
                // earlier saving call on this instance.
                switch (ModoEjecucion)
                {
                    case Enumeradores.eModoEjecucion.PROGRAMADO:
                    case Enumeradores.eModoEjecucion.REINTENTO:
                    case Enumeradores.eModoEjecucion.REMOTO:
                        foreach (CLS_Bitacora_Info BitacoraItemInfo in BitacoraListInfo)
                        {
                            BitacoraItemInfo.ExecutionKey = BitacoraInfo.ExecutionKey;
                            CLS_Bitacora_BAL.Save(BitacoraItemInfo);
                        }
                        break;
                }
            }
            catch (Exception ex)
            {
                // A failure while building or saving the log is only logged. The entry is still
                // returned, possibly with some fields unset.
                Funciones.Log(string.Format("Error al guardar en bitácora. {0}", ex.Message), EventLogEntryType.Error, 0);
            }

            return BitacoraInfo;
        }

        /// <summary>
        /// Runs the task named by a conditional entry as a standalone task. With no schedule
        /// passed, it does no retry bookkeeping and starts no further conditionals. CONDICIONAL
        /// mode is not saved directly, so its entry reaches the store only through a later saving
        /// call on this instance. Empty input returns quietly; an unknown key and any other
        /// exception are logged instead of propagating.
        /// </summary>
        public void PerformConditionalTask(CLS_ConditionalTask_Info ConditionalTask, CLS_Execution_Info ExecutionInfo)
        {
            try
            {
                if (ConditionalTask == null)
                {
                    return;
                }

                if (string.IsNullOrWhiteSpace(ConditionalTask.ConditionalTaskKey))
                {
                    return;
                }

                CLS_Task_Info TaskInfo = ConfigurationBal.GetEntityTask(ConditionalTask.ConditionalTaskKey);

                if (TaskInfo == null)
                {
                    throw new Exception(string.Format("No se encontró la tarea condicional con la clave {0}", ConditionalTask.ConditionalTaskKey));
                }

                PerformTask(TaskInfo, null, ExecutionInfo, Enumeradores.eModoEjecucion.CONDICIONAL, null);
            }
            catch (Exception ex)
            {
                Funciones.Log(string.Format("Tarea condicional. {0}", ex.Message), EventLogEntryType.Error, 0);
            }
        }

        #region PERFORM TASKS

        /// <summary>
        /// Asks a client over the socket server to start the program at TaskInfo.Path with
        /// TaskInfo.Parameters, then tracks the returned process id from this process. Every
        /// failure, including a timeout kill, comes back as an ERROR result.
        /// </summary>
        public CLS_TaskResult_Info PerformExecuteApplication(CLS_Task_Info TaskInfo)
        {
            CLS_TaskResult_Info TaskResultInfo = new CLS_TaskResult_Info();

            try
            {
                Request Request = new Request();
                Request.ResquestType = eRequestType.EXECUTE_PROCESS;
                Request.RequestDate = DateTime.Now;
                Request.Description = "ServerZero está solicitando ejecutar una aplicación.";
                CLS_ExcuteApp_Info Data = new CLS_ExcuteApp_Info()
                {
                    ApplicationPath = TaskInfo.Path,
                    Params = TaskInfo.Parameters
                };

                Request.Data = CLS_Json.SerializeObject(Data);

                // VerifyTray is tried up to three times. A failure of the first call triggers the
                // second; a failure of the second reaches the outer catch, which makes the third.
                // Only a failure of the third escapes to the method's catch and ends the task as
                // ERROR.
                try
                {
                    try
                    {
                        CLS_Tray_BAL.VerifyTray(ConfigurationBal);
                    }
                    catch (Exception)
                    {
                        CLS_Tray_BAL.VerifyTray(ConfigurationBal);
                    }
                }
                catch (Exception)
                {
                    CLS_Tray_BAL.VerifyTray(ConfigurationBal);
                }

                // The fixed identifier addresses the client that launches the application, and 300
                // is passed as SendRequest's last argument. A null response means no answer was
                // obtained.
                Response Response = Server.SendRequest("6c959444-97b6-4ff5-aed1-c99302e9132e", null, Request, 300);

                if (Response == null)
                {
                    throw new Exception("No fue posible verificar la ejecución de la aplicación");
                }

                TaskResultInfo.Message = Response.Description;
                TaskResultInfo.Status = Response.OK ? Enumeradores.eTaskStatus.OK : Enumeradores.eTaskStatus.ERROR;

                if (TaskResultInfo.Status == Enumeradores.eTaskStatus.OK)
                {
                    // An OK response must carry the started process id as text in Data. It is
                    // parsed with Convert.ToInt32, so a non-numeric value fails inside the
                    // tracking block.
                    if (string.IsNullOrWhiteSpace(Response.Data))
                    {
                        throw new Exception(string.Format("No se recibió el Id del proceso ejecutado."));
                    }

                    try
                    {
                        Process Process = Process.GetProcessById(Convert.ToInt32(Response.Data));

                        // TimeOut is in minutes: 2 becomes 120000 ms for WaitForExit, and when
                        // that expires the process is killed and the task fails. A value of zero
                        // or less passes -1 instead of a limit.
                        if (TaskInfo.TimeOut > 0)
                        {
                            if (!Funciones.WaitForExit(Process, TaskInfo.TimeOut * 60000))
                            {
                                Process.Kill();
                                throw new Exception("La aplicación tardó mucho en finalizar. Proceso cancelado por configuración de usuario.");
                            }
                        }
                        else
                        {
                            Funciones.WaitForExit(Process, -1);
                        }
                    }
                    catch (Exception ex)
                    {
                        // Any tracking error is rewrapped with a common prefix, keeping only the
                        // message text. This includes the timeout above and GetProcessById's
                        // exception for an id that no longer exists.
                        throw new Exception(string.Format("No fue posible dar seguimiento a la aplicación debido al siguiente conflicto: {0}", ex.Message));
                    }
                }
            }
            catch (Exception ex)
            {
                TaskResultInfo.Message = ex.Message;
                TaskResultInfo.Status = Enumeradores.eTaskStatus.ERROR;
            }

            return TaskResultInfo;
        }

        /// <summary>
        /// Runs each list entry in order through PerformTask in LISTA_DE_TAREAS mode with the
        /// entry's Key, sharing the schedule and execution state. Item-level conditionals fire, but
        /// retry bookkeeping and saving are left to the calling run. The list reports OK only if no
        /// item's log entry failed; an empty list is an error.
        /// </summary>
        public CLS_TaskResult_Info PerformTaskList(CLS_ScheduledTask_Info ScheduledTaskInfo, CLS_Task_Info TaskInfo, CLS_Execution_Info ExecutionInfo)
        {
            CLS_TaskResult_Info TaskResultInfo = new CLS_TaskResult_Info();

            try
            {
                if(TaskInfo.TasksList == null || TaskInfo.TasksList.Count <= 0)
                {
                    throw new Exception("La lista de tareas está vacia");
                }

                bool Success = true;
                foreach (CLS_Task_Info.CLS_TaskList_Info ListItemInfo in TaskInfo.TasksList)
                {
                    try
                    {
                        CLS_Task_Info ItemTaskInfo = ConfigurationBal.GetEntityTask(ListItemInfo.TaskKey);
                        CLS_Bitacora_Info BitacoraInfo = PerformTask(ItemTaskInfo, ScheduledTaskInfo, ExecutionInfo, Enumeradores.eModoEjecucion.LISTA_DE_TAREAS, ListItemInfo.Key);

                        // A missing task still produces a failing entry through PerformTask's
                        // placeholder, so it makes the list fail. An exception thrown inside this
                        // try is only logged and leaves Success unchanged.
                        if (BitacoraInfo != null && !BitacoraInfo.Success)
                        {
                            Success = false;
                        }
                    }
                    catch (Exception ex)
                    {
                        Funciones.Log(string.Format("Ejecutar lista de tareas. {0}. {1}", TaskInfo.TaskDescription, ex.Message), EventLogEntryType.Error, 0);
                    }
                }

                if (Success)
                {
                    TaskResultInfo.Status = Enumeradores.eTaskStatus.OK;
                    TaskResultInfo.Message = Funciones.GetStatusDescription(TaskResultInfo.Status, Enumeradores.eTipoTarea.LISTA_DE_TAREAS);
                }
                else
                {
                    throw new Exception("No todas las tareas se ejecutaron correctamente");
                }
            }
            catch (Exception ex)
            {
                TaskResultInfo.Message = ex.Message;
                TaskResultInfo.Status = Enumeradores.eTaskStatus.ERROR;
            }

            return TaskResultInfo;
        }

        /// <summary>
        /// Sends the mail template named by EmailTemplateKey using the configured account. For
        /// BackgroundApp tasks it first writes a spreadsheet of this instance's scheduled results
        /// and attaches it. The attachment is deleted whether or not the send succeeds.
        /// </summary>
        public CLS_TaskResult_Info PerformSendMail(CLS_Task_Info TaskInfo)
        {
            CLS_TaskResult_Info TaskResultInfo = new CLS_TaskResult_Info();

            try
            {
                List<string> AttachmentFileList = null;

                if (TaskInfo.BackgroundApp)
                {
                    try
                    {
                        // The file is named after the scheduled list task if one has run on this
                        // instance, otherwise after the first recorded result. With no results at
                        // all the indexer throws, the inner catch only prints it, and the mail
                        // goes out without an attachment.
                        CLS_TaskResult_Info ItemTaskResultInfo = TaskResultListInfo.Find(x => x.TaskInfo.TaskType == Enumeradores.eTipoTarea.LISTA_DE_TAREAS && x.HasScheduled);
                        if (ItemTaskResultInfo == null)
                        {
                            ItemTaskResultInfo = TaskResultListInfo[0];
                        }

                        string FileName = "ResultadoTarea_" + ItemTaskResultInfo.TaskInfo.Key;
                        string TEMPPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TEMP");

                        AttachmentFileList = new List<string>();
                        // The attachment path is TEMP under the application base directory plus
                        // FileName and .xls. It is listed before the workbook is written, and the
                        // cleanup below deletes it only if it exists.
                        AttachmentFileList.Add(Path.Combine(TEMPPath, FileName + ".xls"));

                        if (!Directory.Exists(TEMPPath))
                        {
                            Directory.CreateDirectory(TEMPPath);
                        }

                        DataTable ResultTable = new DataTable();
                        ResultTable.Columns.Add("TaskKey", typeof(string)).Caption = "Clave de tarea";
                        ResultTable.Columns.Add("TaskType", typeof(string)).Caption = "Tipo de tarea";
                        ResultTable.Columns.Add("Description", typeof(string)).Caption = "Descripción";
                        ResultTable.Columns.Add("ExecutionDate", typeof(string)).Caption = "Fecha de ejecución";
                        ResultTable.Columns.Add("Status", typeof(string)).Caption = "Estatus";
                        ResultTable.Columns.Add("Success", typeof(string)).Caption = "Correcto";
                        ResultTable.Columns.Add("Message", typeof(string)).Caption = "Mensaje";

                        // Rows follow execution start time and include only results that came with
                        // a schedule. The mail task's own result is added after this method
                        // returns, so it is not in the report.
                        List<CLS_TaskResult_Info> Results = TaskResultListInfo.OrderBy(x => x.ExecutionDate).ToList();
                        foreach (CLS_TaskResult_Info TaskResultItemInfo in Results)
                        {
                            if (TaskResultItemInfo.HasScheduled)
                            {
                                DataRow ResultRow = ResultTable.NewRow();
                                ResultRow.BeginEdit();

                                ResultRow["TaskKey"] = TaskResultItemInfo.TaskInfo.Key;
                                ResultRow["TaskType"] = TaskResultItemInfo.TaskInfo.TaskType;
                                ResultRow["Description"] = TaskResultItemInfo.TaskInfo.TaskDescription;
                                ResultRow["ExecutionDate"] = TaskResultItemInfo.ExecutionDate;
                                ResultRow["Status"] = Funciones.GetStatusDescription(TaskResultItemInfo.Status, TaskResultItemInfo.TaskInfo.TaskType);
                                ResultRow["Success"] = ExecutedSuccessfully(TaskResultItemInfo.Status) ? "Sí" : "No";
                                ResultRow["Message"] = TaskResultItemInfo.Message;

                                ResultRow.EndEdit();
                                ResultTable.Rows.Add(ResultRow);
                            }
                        }

                        CLS_Excel.Save2ExcelFile(ResultTable, TEMPPath, FileName);
                    }
                    catch (Exception ex)
                    {
                        Console.WriteLine("PerformSendMail: " + ex.Message);
                    }
                }

                try
                {
                    CLS_EmailConfig_Info EmailConfigInfo = ConfigurationBal.GetEntityEmailConfig();
                    CLS_EmailTemplate_Info EmailTemplateInfo = ConfigurationBal.GetEntityEmailTemplate(TaskInfo.EmailTemplateKey);

                    // AttachmentFileList is still null when no report was built. A false return
                    // becomes an exception, so it ends as ERROR like any other failure.
                    if (Funciones.SendMail(EmailConfigInfo, EmailTemplateInfo, AttachmentFileList))
                    {
                        TaskResultInfo.Status = Enumeradores.eTaskStatus.OK;
                        TaskResultInfo.Message = Funciones.GetStatusDescription(TaskResultInfo.Status, Enumeradores.eTipoTarea.ENVIAR_CORREO);
                    }
                    else
                    {
                        throw new Exception("Error desconocido. El correo no pudo ser enviado");
                    }
                }
                finally
                {
                    // Cleanup errors are only printed to the console, so they cannot replace the
                    // send outcome or its exception.
                    try
                    {
                        if (AttachmentFileList != null && AttachmentFileList.Count > 0)
                        {
                        foreach (string path in AttachmentFileList)
                        {
                            if (File.Exists(path))
                            {
                                File.Delete(path);
                            }
                        }
                    }
                    }
                    catch (Exception ex)
                    {
                        Console.WriteLine("PerformSendMail: " + ex.Message);
                    }
                }
            }
            catch (Exception ex)
            {
                TaskResultInfo.Message = ex.Message;
                TaskResultInfo.Status = Enumeradores.eTaskStatus.ERROR;
            }

            return TaskResultInfo;
        }

        /// <summary>
        /// Builds one notification from the task fields, attaches this instance's log entries as
        /// its task data, and sends it in one of three ways chosen by Index. An Index other than 0,
        /// 1 or 2 sends nothing but still reports OK. Any exception from a send ends the task as
        /// ERROR, even if earlier sends in the loop went out.
        /// </summary>
        public CLS_TaskResult_Info PerformPushNotification(CLS_Task_Info TaskInfo)
        {
            CLS_TaskResult_Info TaskResultInfo = new CLS_TaskResult_Info();

            try
            {
                CLS_PushNotifications.PushNotificationInfo PushNotificationInfo = new CLS_PushNotifications.PushNotificationInfo();
                PushNotificationInfo.Authorization = TaskInfo.Authorization;
                PushNotificationInfo.App_Id = TaskInfo.AppId;
                PushNotificationInfo.Message = TaskInfo.Message;
                PushNotificationInfo.DataInfo = new CLS_PushNotifications.PushNotificationDataInfo();
                PushNotificationInfo.DataInfo.Title = TaskInfo.Title;
                PushNotificationInfo.DataInfo.Description = TaskInfo.Description;
                PushNotificationInfo.DataInfo.NotificationDate = DateTime.Now;
                PushNotificationInfo.DataInfo.Priority = TaskInfo.Parameters;
                // Assigns the same list object rather than a copy, so the notification carries
                // every log entry recorded on this instance up to the send.
                PushNotificationInfo.DataInfo.Tasks = BitacoraListInfo;

                switch (TaskInfo.Index)
                {
                    case 0://POR FILTRO
                        // User holds one name per line, split on Environment.NewLine. Each
                        // non-blank name gets its own filter and its own send, so three names mean
                        // three notifications. A null User throws here.
                        string[] UserList = TaskInfo.User.Split(new string[] { System.Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries);

                        for (int i = 0; i < UserList.Length; i++)
                        {
                            string User = UserList[i];

                            if (!string.IsNullOrWhiteSpace(User))
                            {
                                PushNotificationInfo.Filters = CLS_PushNotifications.GetProjectUserFilter(TaskInfo.ProjectId, User.Trim().ToUpper());
                                CLS_PushNotifications.SendPushNotification(PushNotificationInfo);
                            }
                        }

                        break;
                    case 1://POR PRIORIDAD
                        // Priority mode makes a single send filtered by project and
                        // TaskInfo.Priority.
                        PushNotificationInfo.Filters = CLS_PushNotifications.GetProjectPriorityFilter(TaskInfo.ProjectId, TaskInfo.Priority);
                        CLS_PushNotifications.SendPushNotification(PushNotificationInfo);
                        break;
                    case 2://POR USUARIO
                        PushNotificationInfo.UsersTokens = new List<string>();

                        // Tokens are trimmed and deduplicated case-insensitively, then sent in one
                        // request. For example, entries abc, " ABC " and def give the two tokens
                        // abc and def.
                        string[] Users = TaskInfo.User.Split(new string[] { System.Environment.NewLine }, StringSplitOptions.RemoveEmptyEntries);
                        for (int i = 0; i < Users.Length; i++)
                        {
                            string User = Users[i];

                            if (!PushNotificationInfo.UsersTokens.Contains(User.Trim(), StringComparer.OrdinalIgnoreCase))
                            {
                                PushNotificationInfo.UsersTokens.Add(User.Trim());
                            }
                        }

                        CLS_PushNotifications.SendPushNotification(PushNotificationInfo);

                        break;
                }

                TaskResultInfo.Status = Enumeradores.eTaskStatus.OK;
                TaskResultInfo.Message = Funciones.GetStatusDescription(TaskResultInfo.Status, Enumeradores.eTipoTarea.ENVIAR_NOTIFICACION_PUSH);
            }
            catch (Exception ex)
            {
                TaskResultInfo.Message = ex.Message;
                TaskResultInfo.Status = Enumeradores.eTaskStatus.ERROR;
            }

            return TaskResultInfo;
        }

        public CLS_TaskResult_Info MonitoringDataBaseStatus(CLS_Task_Info TaskInfo)
        {
            CLS_TaskResult_Info TaskResultInfo = new CLS_TaskResult_Info();

            try
            {
                string Message = string.Empty;
                // Builds a connection string from the task's server, user, password and database
                // and probes it. The check's out message becomes the error text when the database
                // is not reachable.
                if (CLS_SqlConnection_DAL.IsDataBaseAvailable(Funciones.BuildSQLConnectionString(TaskInfo.Server, TaskInfo.User, TaskInfo.Password, TaskInfo.DataBase), out Message))
                {
                    TaskResultInfo.Status = Enumeradores.eTaskStatus.OK;
                    TaskResultInfo.Message = Funciones.GetStatusDescription(TaskResultInfo.Status, Enumeradores.eTipoTarea.MONITOREAR_BASE_DE_DATOS);
                }
                else
                {
                    throw new Exception(Message);
                }
            }
            catch (Exception ex)
            {
                TaskResultInfo.Message = ex.Message;
                TaskResultInfo.Status = Enumeradores.eTaskStatus.ERROR;
            }

            return TaskResultInfo;
        }

        public CLS_TaskResult_Info MonitoringHostStatus(CLS_Task_Info TaskInfo)
        {
            CLS_TaskResult_Info TaskResultInfo = new CLS_TaskResult_Info();

            try
            {
                string Message = string.Empty;
                // 5000 is passed as IsHostAvailable's last argument. On failure, its out message
                // becomes the error text.
                if (Funciones.IsHostAvailable(TaskInfo.Server, out Message, 5000))
                {
                    TaskResultInfo.Status = Enumeradores.eTaskStatus.OK;
                    TaskResultInfo.Message = Funciones.GetStatusDescription(TaskResultInfo.Status, Enumeradores.eTipoTarea.MONITOREAR_EQUIPO_EN_RED);
                }
                else
                {
                    throw new Exception(Message);
                }
            }
            catch (Exception ex)
            {
                TaskResultInfo.Message = ex.Message;
                TaskResultInfo.Status = Enumeradores.eTaskStatus.ERROR;
            }

            return TaskResultInfo;
        }

        public CLS_TaskResult_Info MonitoringApplication(CLS_Task_Info TaskInfo)
        {
            CLS_TaskResult_Info TaskResultInfo = new CLS_TaskResult_Info();

            try
            {
                //STEP 1. SEND REQUEST TO CLIENT
                Request Request = new Request();
                Request.ResquestType = eRequestType.TEST_CLIENT;
                Request.RequestDate = DateTime.Now;
                Request.Description = "ServerZero está solicitando el estatus de la aplicación.";

                // Pings the client registered under AppId and Title with a TEST_CLIENT request.
                // The client's OK flag and description become the result, and a null response is
                // reported as the application not running.
                Response Response = Server.SendRequest(TaskInfo.AppId, TaskInfo.Title, Request);

                if (Response == null)
                {
                    throw new Exception("La aplicación no respondió, verifique que se encuentre en ejecución.");
                }

                TaskResultInfo.Message = Response.Description;
                TaskResultInfo.Status = Response.OK ? Enumeradores.eTaskStatus.OK : Enumeradores.eTaskStatus.ERROR;
            }
            catch (Exception ex)
            {
                TaskResultInfo.Message = ex.Message;
                TaskResultInfo.Status = Enumeradores.eTaskStatus.ERROR;
            }

            return TaskResultInfo;
        }

        /// <summary>
        /// Hands the serialized task to the client application with the fixed identifier, then
        /// waits until that client posts back a result through the server's stored-request table.
        /// The result object is replaced by the one the client sends. The local timeout and all
        /// errors produce ERROR status.
        /// </summary>
        public CLS_TaskResult_Info PerformExecuteProcess_Remote(CLS_ScheduledTask_Info ScheduledTaskInfo, CLS_Task_Info TaskInfo, string TaskListItemKey)
        {
            CLS_TaskResult_Info result = new CLS_TaskResult_Info();
            string RequestId = string.Empty;
            string ClientAppId = "d2446d26-a181-41bb-a9cf-fc366c723d4f";

            try
            {
                //SOLICITUD PARA QUE EL CLIENTE PROCESE LA TAREA REMOTA
                Request Request = new Request();
                Request.ResquestType = eRequestType.EXECUTE_PROCESS;
                Request.Description = "EXECUTE_TASK";
                Request.Data = CLS_Json.SerializeObject(TaskInfo);
                CLS_Json.DeserializeObject(Request.Data, typeof(CLS_Task_Info));
                // Stored before sending, so a result that arrives before the first response is kept.
                RequestId = Request.Id;
                Server.AddStoredExecuteTaskRequestId(RequestId);

                // This immediate response only acknowledges the request. The task's outcome
                // arrives later as a separate stored request.
                Response response = Server.SendRequest(ClientAppId, string.Empty, Request);

                if (response == null)
                {
                    throw new Exception("No fue posible obtener una respuesta para ejecutar el proceso de forma remota.");
                }

                if (!response.OK)
                {
                    throw new Exception(string.Format("La ejecución remota no fue posible debido al siguiente error: {0}", response.Description));
                }

                //ESPERAR EL RESULTADO DE LA EJECUCIÓN DE LA TAREA
                using (ManualResetEvent RequestReceivedDone = new ManualResetEvent(false))
                {
                    //ESPERAR COINCIDENCIA EN LA SOLICITUD RECIBIDA PARA CAMBIAR LA VARIABLE RequestReceivedDone
                    Task<string> t = Task.Run(
                        () =>
                        {
                            try
                            {
                                string Description;
                                Stopwatch WaitWatch = Stopwatch.StartNew();

                                //RESPUESTA A LA SOLICITUD
                                do
                                {
                                    // Polls every 100 ms. Each pass checks, in order, the timeout,
                                    // that the client is still connected, that the stored entry
                                    // still exists, and whether the client's result has arrived.
                                    Thread.Sleep(100);

                                    // As with a local process, the wait ends at the timeout only when the task is cancelled then.
                                    if (TaskInfo.KillOnTimeOut && TaskInfo.TimeOut > 0 && WaitWatch.ElapsedMilliseconds >= TaskInfo.TimeOut * 60000L)
                                    {
                                        // The elapsed time is compared in long arithmetic, so
                                        // large minute values do not overflow. A timeout yields a
                                        // non-OK description, so the task ends as ERROR with
                                        // TimeOut set rather than with TIME_OUT status.
                                        result.TimeOut = true;
                                        Description = "La aplicación remota tardó mucho en responder. Tiempo de espera agotado por configuración de usuario.";
                                        break;
                                    }

                                    //SI EL CLIENTE SE DESCONECTÓ DURANTE LA ESPERA
                                    CLS_ConnectedClient_Info ClientSearch = Server.ConnectedClientBal.FindClient(ClientAppId, null);

                                    // A disconnected client ends the wait through the catch below,
                                    // and its message becomes the task error.
                                    if (ClientSearch == null)
                                    {
                                        throw new Exception("Se ha perdido la comunicación con la applicación remota que se encarga de ejecutar la tarea.");
                                    }

                                    CLS_StoredRequest_Info StoredInfo = Server.FindStoredExecuteTaskRequestInfo(RequestId);
                                    // If the stored entry is gone, the wait ends with an error
                                    // description.
                                    if (StoredInfo == null)
                                    {
                                        Description = "No es posible obtener una respuesta remota, no se encontró la solicitud de ejecución";
                                        break;
                                    }

                                    if (StoredInfo.request != null)
                                    {
                                        // The client's payload is deserialized into a new result
                                        // that replaces the local one, and the client receives an
                                        // acknowledgement. Only the description OK lets the method
                                        // return that result without overwriting its status.
                                        result = CLS_Json.DeserializeObject(StoredInfo.request.Data, typeof(CLS_TaskResult_Info)) as CLS_TaskResult_Info;
                                        Response ResponseTo = new Response();
                                        ResponseTo.OK = true;
                                        ResponseTo.Description = "Resultado de la tarea recibida correctamente.";
                                        Server.SendResponse(ClientAppId, null, ResponseTo);
                                        Description = "OK";
                                        break;
                                    }
                                } while (true);
                                return Description;
                            }
                            catch (Exception ex)
                            {
                                Funciones.Log(ex.Message, EventLogEntryType.Error, 0);
                                return ex.Message;
                            }
                            finally
                            {
                                // Set in finally so the caller's wait is released on every exit
                                // path of the polling task, including exceptions.
                                RequestReceivedDone.Set();
                            }
                        });

                    // Blocks the calling thread until the polling task finishes; its returned
                    // description decides success or failure.
                    RequestReceivedDone.WaitOne();

                    if (t.Result != "OK")
                    {
                        throw new Exception(t.Result);
                    }
                }
            }
            catch (Exception ex)
            {
                result.Message = ex.Message;
                result.Status = Enumeradores.eTaskStatus.ERROR;
            }
            finally
            {
                // Unregisters the request id on every exit. If the failure happened before the id
                // was assigned, an empty id is passed.
                Server.RemoveStoredExecuteTaskRequestId(RequestId);
            }

            return result;
        }

        /// <summary>
        /// Runs the process task's assembly on a background thread inside this server, while a
        /// monitoring loop relays progress to the GUI, and waits up to TimeOut minutes. The result
        /// object is shared: ExecuteProcess fills its status, message and data, and this method
        /// adds the timeout outcome.
        /// </summary>
        public CLS_TaskResult_Info PerformExecuteProcess(CLS_ScheduledTask_Info ScheduledTaskInfo, CLS_Task_Info TaskInfo, string TaskListItemKey)
        {
            CLS_TaskResult_Info result = new CLS_TaskResult_Info();
            CancellationTokenSource cancelTokenSource = new CancellationTokenSource();//-> PARA CANCELAR EL TASK QUE ESTÁ PROCESANDO

            //SEND PROCESSING MESSAGE TO CLIENT UI
            Response response = new Response();

            try
            {
                response.Id = "CLIENT_RESPONSE";
                response.Description = "Proceso iniciado";
                // Data carries the schedule key, or an empty string for unscheduled runs, and the
                // same value goes with every progress message.
                response.Data = ScheduledTaskInfo == null ? string.Empty : ScheduledTaskInfo.Key;

                if(Server != null)
                {
                    Server.SendResponseToGUI(response);
                    // The result's Id is registered as an anonymous client. The same id is passed
                    // to the assembly, and the monitoring loop looks for it among connected
                    // clients.
                    Server.AnonymousClient_Add(result.Id.ToString());
                }

                ManualResetEvent mre = new ManualResetEvent(false);

                //BACKGROUND PROCESS
                CLS_BackgroundCallBack bgdTask = new CLS_BackgroundCallBack();
                // ExecuteProcess sets mre when it finishes, whatever the outcome; the wait below
                // depends on that signal.
                bgdTask.RunMethod(new Thread(() => { ExecuteProcess(mre, result, TaskInfo); }));

                //PROCESSING MESSAGES
                MonitoringProcess(result.Id.ToString(), response.Data, cancelTokenSource.Token);

                //WAIT FOR EXECUTED ASYNC TASK (PROCESS)
                if (!mre.WaitOne(TaskInfo.TimeOut > 0 ? TaskInfo.TimeOut * 60000 : -1))
                {
                    // Reached only when the wait expires after TimeOut minutes times 60000 ms.
                    // When TimeOut is zero or less, -1 is passed and WaitOne waits indefinitely.
                    result.TimeOut = true;

                    if (ScheduledTaskInfo != null && ScheduledTaskInfo.ConditionalTasks != null && ScheduledTaskInfo.ConditionalTasks.Count > 0)
                    {
                        List<CLS_ConditionalTask_Info> ConditionalTasks = null;
                        // TIME_OUT conditionals are chosen the same way PerformTask chooses the
                        // others: those without a list item key for a top-level run, and those
                        // matching the item key case-insensitively for a list item. They run with
                        // no execution state while the process may still be running.
                        if (string.IsNullOrWhiteSpace(TaskListItemKey))
                        {
                            ConditionalTasks = ScheduledTaskInfo.ConditionalTasks.FindAll(x => x.Condition == Enumeradores.eTaskStatus.TIME_OUT && string.IsNullOrWhiteSpace(x.TaskListItemKey));
                        }
                        else
                        {
                            ConditionalTasks = ScheduledTaskInfo.ConditionalTasks.FindAll(x => x.Condition == Enumeradores.eTaskStatus.TIME_OUT && !string.IsNullOrWhiteSpace(x.TaskListItemKey) && !string.IsNullOrWhiteSpace(TaskListItemKey) && x.TaskListItemKey.Equals(TaskListItemKey, StringComparison.OrdinalIgnoreCase));
                        }

                        if (ConditionalTasks != null && ConditionalTasks.Count > 0)
                        {
                            foreach (CLS_ConditionalTask_Info ConditionalTaskInfo in ConditionalTasks)
                            {
                                PerformConditionalTask(ConditionalTaskInfo, null);
                            }
                        }
                    }

                    // With KillOnTimeOut, the worker is aborted and the exception makes the status
                    // TIME_OUT in the catch. Without it, the method waits for the process to
                    // finish, keeping TimeOut set and the status that ExecuteProcess wrote.
                    if (TaskInfo.KillOnTimeOut)
                    {
                        bgdTask.Abort();
                        throw new Exception("El proceso tardó mucho en responder. Proceso cancelado por configuración de usuario.");
                    }

                    mre.WaitOne();
                }
            }
            catch (Exception ex)
            {
                result.Message = ex.Message;

                // TimeOut distinguishes an expired wait from any other failure raised in this
                // method.
                if (result.TimeOut)
                {
                    result.Status = Enumeradores.eTaskStatus.TIME_OUT;
                }
                else
                {
                    result.Status = Enumeradores.eTaskStatus.ERROR;
                }
            }
            finally
            {
                //CANCEL MONITORING THREAD
                cancelTokenSource.Cancel();

                //SEND FINISHED MESSAGE TO CLIENT UI
                response.Description = string.Format("Proceso finalizado: {0}", result.Message);

                // The monitoring loop was cancelled just above and stops at its next check. The
                // anonymous client is removed, then the GUI receives a final message containing
                // the result text.
                if (Server != null)
                {
                    Server.AnonymousClient_Remove(result.Id.ToString());
                    Server.SendResponseToGUI(response);
                }
            }

            return result;
        }

        /// <summary>
        /// Starts a background loop and returns at once. Each cycle looks for the client with
        /// ClientId up to 10 times, one second apart, asks a found client for its status, sends the
        /// outcome text to the GUI when it is connected, then sleeps 5 seconds. The sleeps are not
        /// interrupted, so the loop can run a few seconds past cancellation.
        /// </summary>
        private void MonitoringProcess(string ClientId, string ScheduledTaskKey, CancellationToken cancellationToken)
        {
            Task.Run(() =>
            {
                try
                {
                    while (!cancellationToken.IsCancellationRequested)
                    {
                        string Message = string.Empty;
                        try
                        {
                            if (Server == null)
                            {
                                throw new Exception("Servidor de comunicación por sockets no encontrado.");
                            }

                            int MaxRetries = 10;
                            bool ClientWasFound = false;

                            // The search exits early on success or cancellation. After 10 misses,
                            // the cycle reports that no feedback was obtained.
                            while (MaxRetries > 0 && !ClientWasFound)
                            {
                                ClientWasFound = Server.ConnectedClientBal.FindClient(ClientId, null) != null;
                                if (ClientWasFound)
                                {
                                    break;
                                }

                                if (cancellationToken.IsCancellationRequested)
                                {
                                    break;
                                }

                                MaxRetries -= 1;
                                Thread.Sleep(1000);
                            }

                            if (cancellationToken.IsCancellationRequested)
                            {
                                break;
                            }

                            Response ResponseTo = null;
                            if(ClientWasFound)
                            {
                                //STEP 1. SEND REQUEST TO CLIENT
                                Request Request = new Request();
                                Request.ResquestType = eRequestType.TEST_CLIENT;
                                Request.RequestDate = DateTime.Now;
                                Request.Description = "ServerZero está solicitando el estatus de la aplicación.";

                                 ResponseTo = Server.SendRequest(ClientId, null, Request);
                            }

                            if (ResponseTo == null)
                            {
                                if(ClientWasFound)
                                {
                                    Message = "No se logró obtener una respuesta del proceso.";
                                }
                                else
                                {
                                    Message = "No se pudo obtener retroalimentación del proceso.";
                                }
                            }
                            else
                            {
                                //STEP 2. UPDATE PROCESS MONITOING
                                Message = ResponseTo.Description;
                            }
                        }
                        catch (Exception ex)
                        {
                            // Errors within one cycle are logged and shown to the GUI as that
                            // cycle's message, and the loop keeps going.
                            Funciones.Log(ex.Message, EventLogEntryType.Error, 0);
                            Message = ex.Message;
                        }
                        finally
                        {
                            if (Server != null)
                            {
                                if (Server.GUIIsConnected())
                                {
                                    //SEND RESPONSE TO CLIENT UI
                                    Response response = new Response();
                                    response.Id = "CLIENT_RESPONSE";
                                    response.OK = true;
                                    response.Description = Message;
                                    response.Data = ScheduledTaskKey;
                                    Server.SendResponseToGUI(response);
                                }
                            }

                            // Runs after every cycle, failed ones included, so status requests go
                            // out at most once per 5 seconds plus the search time.
                            Thread.Sleep(5000);
                        }
                    }
                }
                catch (Exception ex)
                {
                    Funciones.Log(string.Format("MonitoringProcess: {0}", ex.Message), EventLogEntryType.Error, 0);
                }

                return;
            });
        }

        /// <summary>
        /// Loads a DLL, runs its option with the result's Id and the task's parameters, and copies
        /// the returned response into result. mre is set in finally, so PerformExecuteProcess is
        /// released on success, failure or missing input alike.
        /// </summary>
        private void ExecuteProcess(ManualResetEvent mre, CLS_TaskResult_Info result, CLS_Task_Info TaskInfo)
        {
            try
            {
                FileInfo FileInfo = new FileInfo(TaskInfo.Path);//PATH llega del cliente
                List<FileVersionInfo> FileVersions = Funciones.GetVersions(TaskInfo.Path);

                string assemblyFile = string.Empty;

                // Assembly choice: Title names a file in Path's directory; otherwise the first
                // file from GetVersions(Path) is used; otherwise Path itself. Example: Path
                // C:\Jobs\run.exe with Title job.dll gives C:\Jobs\job.dll.
                if(!string.IsNullOrWhiteSpace(TaskInfo.Title))
                {
                    assemblyFile = Path.Combine(FileInfo.DirectoryName, TaskInfo.Title);
                }
                else if(FileVersions != null && FileVersions.Count > 0)
                {
                    assemblyFile = FileVersions[0].FileName;
                }
                else 
                {
                    assemblyFile = FileInfo.FullName;
                }

                // Falls back to Path when the chosen candidate is blank.
                if(string.IsNullOrWhiteSpace(assemblyFile))
                {
                    assemblyFile = FileInfo.FullName;
                }

                if (!File.Exists(assemblyFile))
                {
                    throw new Exception("El archivo DLL especificado no existe");
                }

                // Parameters are required; a null or empty value fails before the assembly is
                // loaded.
                if (string.IsNullOrEmpty(TaskInfo.Parameters))
                {
                    throw new Exception("No se recbieron los parámetros para la ejecución");
                }

                CLS_AssemblyManager AssemblyManager = new CLS_AssemblyManager();
                Response AssemblyResponse = null;

                try
                {
                    AssemblyManager.LoadAssembly("ExecuteProcess", assemblyFile);
                    AssemblyResponse = AssemblyManager.ExecuteOption(result.Id.ToString(), TaskInfo.Parameters);
                }
                finally
                {
                    // Unloaded in finally, so a failure while running the option still unloads the
                    // assembly before the error reaches the catch.
                    AssemblyManager.UnloadAssembly();
                }

                Response ResponseTo = new Response();
                // Reads OK, Description and Data by name from the response's runtime type and
                // casts each one. A null response or a property of another type raises an
                // exception that ends the task as ERROR.
                foreach (var prop in AssemblyResponse.GetType().GetProperties())
                {
                    var value = prop.GetValue(AssemblyResponse);
                    switch (prop.Name)
                    {
                        case "OK":
                            ResponseTo.OK = (bool)value;
                            break;
                        case "Description":
                            ResponseTo.Description = (string)value;
                            break;
                        case "Data":
                            ResponseTo.Data = (string)value;
                            break;
                    }
                }

                if (ResponseTo == null)
                {
                    throw new Exception("No se obtuvo una respuesta después de ejecutar el proceso.");
                }

                // The whole response is kept as JSON in result.Data. PerformTask copies it into
                // the log entry, where GetNotificationRequest parses it back.
                result.Data = CLS_Json.SerializeObject(ResponseTo);

                if (ResponseTo.OK)
                {
                    result.Message = string.Format("DLL ejecutado: {0}. Resultado: {1}", Path.GetFileName(assemblyFile), ResponseTo.Description);
                    result.Status = Enumeradores.eTaskStatus.OK;
                }
                else
                {
                    // A response with OK false becomes an error carrying the assembly's
                    // description.
                    throw new Exception(ResponseTo.Description);
                }
            }
            catch (Exception ex)
            {
                result.Message = ex.Message;
                result.Status = Enumeradores.eTaskStatus.ERROR;
            }
            finally
            {
                mre.Set();
            }
        }

        /// <summary>
        /// Sends the variable table built by GetNotificationRequest to the client under AppId and
        /// Title. The client's OK flag and description become the result.
        /// </summary>
        public CLS_TaskResult_Info PerformNotificationRequest(CLS_Task_Info TaskInfo, bool IsScheduledTask)
        {
            CLS_TaskResult_Info TaskResultInfo = new CLS_TaskResult_Info();

            try
            {
                Request Request = GetNotificationRequest(TaskInfo, IsScheduledTask);
                Response Response = Server.SendRequest(TaskInfo.AppId, TaskInfo.Title, Request);

                if (Response == null)
                {
                    throw new Exception("La aplicación no respondió, verifique que se encuentre en ejecución.");
                }

                TaskResultInfo.Message = Response.Description;
                TaskResultInfo.Status = Response.OK ? Enumeradores.eTaskStatus.OK : Enumeradores.eTaskStatus.ERROR;

            }
            catch (Exception ex)
            {
                TaskResultInfo.Message = ex.Message;
                TaskResultInfo.Status = Enumeradores.eTaskStatus.ERROR;
            }

            return TaskResultInfo;
        }

        public CLS_TaskResult_Info PerformNotificationRequestWs(CLS_Task_Info TaskInfo, bool IsScheduledTask)
        {
            CLS_TaskResult_Info TaskResultInfo = new CLS_TaskResult_Info();

            try
            {
                // Posts the same request, serialized to JSON, to the web service at URL. The
                // call's return value becomes the message, and the status is OK unless it throws.
                if (string.IsNullOrWhiteSpace(TaskInfo.URL))
                {
                    throw new Exception("No se recibió el URL del web service");
                }

                Request Request = GetNotificationRequest(TaskInfo, IsScheduledTask);
                string json = CLS_Json.SerializeObject(Request);

                //TELLME
                TaskResultInfo.Message = CLS_TellMe_BAL.ProcessNotificationByRequest(TaskInfo.URL, json);
                TaskResultInfo.Status = Enumeradores.eTaskStatus.OK;
            }
            catch (Exception ex)
            {
                TaskResultInfo.Message = ex.Message;
                TaskResultInfo.Status = Enumeradores.eTaskStatus.ERROR;
            }

            return TaskResultInfo;
        }

        /// <summary>
        /// Builds a PROCESS_VARIABLE request whose Data is an XML data set holding one table of
        /// rows, each stamped with TaskInfo.Index in VariableId. Rows come from a layout table when
        /// scheduled; otherwise from this instance's log entries, or from its results when no
        /// entries exist yet. If no rows result, it throws.
        /// </summary>
        private Request GetNotificationRequest(CLS_Task_Info TaskInfo, bool IsScheduledTask)
        {
            try
            {
                Request Request = new Request();
                Request.ResquestType = eRequestType.PROCESS_VARIABLE;
                Request.RequestDate = DateTime.Now;
                Request.Description = "ServerZero está solicitando procesar una variable.";

                using (DataTable ResultTable = new DataTable("Variables"))
                {
                    ResultTable.Columns.Add("VariableId", typeof(int));

                    // Scheduled runs send the layout alone, with empty status and message texts
                    // and Description set to SKIP.
                    if (IsScheduledTask)
                    {
                        //NO SE ENVIÓ EL TIPO DE TAREA PROGRAMADA
                        Request.Description = "SKIP";

                        //SOLO PROCESAR TABLA LAYOUT
                        DataTable ItemTable = CLS_TellMe_BAL.GetTableLayout(DateToStringNumber(DateTime.Now), "", "");
                        // Each table gets VariableId before merging. Merge adds missing columns by
                        // name, so the stamped values land in the shared column.
                        if (!ItemTable.Columns.Contains("VariableId"))
                        {
                            ItemTable.Columns.Add("VariableId", typeof(int));
                        }

                        if (ItemTable.Rows.Count > 0)
                        {
                            foreach(DataRow r  in ItemTable.Rows)
                            {
                                r["VariableId"] = TaskInfo.Index;
                            }
                            ResultTable.Merge(ItemTable);
                        }
                    }
                    else
                    {
                        //NO SE VALIDA TAREA PROGRAMADA
                        if (BitacoraListInfo != null && BitacoraListInfo.Count > 0)
                        {
                            //TIENE BITÁCORA
                            foreach (CLS_Bitacora_Info BitacoraItemInfo in BitacoraListInfo)
                            {
                                try
                                {
                                    // Entries from local process runs carry the assembly's
                                    // response JSON in Data. TaskType is compared with the enum
                                    // member name from nameof, ignoring case and surrounding
                                    // spaces.
                                    if (!string.IsNullOrWhiteSpace(BitacoraItemInfo.TaskType) && BitacoraItemInfo.TaskType.Trim().Equals(nameof(Enumeradores.eTipoTarea.EJECUTAR_PROCESO), StringComparison.OrdinalIgnoreCase) && BitacoraItemInfo.Data != null && !string.IsNullOrWhiteSpace(BitacoraItemInfo.Data.ToString()))
                                    {
                                        // The raw JSON is appended to TableResponse.txt in the
                                        // base directory only when that file already exists;
                                        // nothing here creates it.
                                        if (File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TableResponse.txt")))
                                        {
                                            File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TableResponse.txt"), BitacoraItemInfo.Data.ToString() + System.Environment.NewLine);
                                        }

                                        Response BitacoraResponse = CLS_Json.DeserializeObject(BitacoraItemInfo.Data.ToString(), typeof(Response)) as Response;
                                        // The response's own Data is read as XML into a data set,
                                        // and only its first table is used. A response without
                                        // Data adds no rows.
                                        if (BitacoraResponse != null && !string.IsNullOrWhiteSpace(BitacoraResponse.Data))
                                        {
                                            //Convert XML data response to DataTable
                                            using (DataSet ds = new DataSet())
                                            using (StringReader reader = new StringReader(BitacoraResponse.Data))
                                            {
                                                ds.ReadXml(reader);

                                                if (ds.Tables.Count > 0)
                                                {
                                                    DataTable ItemTable = ds.Tables[0];

                                                    if (!ItemTable.Columns.Contains("VariableId"))
                                                    {
                                                        ItemTable.Columns.Add("VariableId", typeof(int));
                                                    }

                                                    if (ItemTable.Rows.Count > 0)
                                                    {
                                                        foreach (DataRow r in ItemTable.Rows)
                                                        {
                                                            r["VariableId"] = TaskInfo.Index;
                                                        }
                                                        ResultTable.Merge(ItemTable);
                                                    }
                                                }
                                            }//END DataSet and StringReader usings
                                        }
                                    }
                                    else
                                    {
                                        // Every other entry contributes one layout table built
                                        // from the entry's success flag and a "status. message"
                                        // text.
                                        DataTable ItemTable = CLS_TellMe_BAL.GetTableLayout(DateToStringNumber(DateTime.Now), BitacoraItemInfo.Success.ToString(), string.Format("{0}. {1}", BitacoraItemInfo.Status, BitacoraItemInfo.Message));
                                        
                                        if (!ItemTable.Columns.Contains("VariableId"))
                                        {
                                            ItemTable.Columns.Add("VariableId", typeof(int));
                                        }

                                        if (ItemTable.Rows.Count > 0)
                                        {
                                            foreach (DataRow r in ItemTable.Rows)
                                            {
                                                r["VariableId"] = TaskInfo.Index;
                                            }
                                            ResultTable.Merge(ItemTable);
                                        }
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // A bad entry, such as unreadable XML, is logged and skipped
                                    // so the remaining entries still merge.
                                    Funciones.Log(string.Format("Error al combinar tabla para enviar variable a TellMe:  {0}", ex.Message), EventLogEntryType.Error, 0);
                                }
                            }
                        }
                        else
                        {
                            //NO TIENE REGISTROS EN LA BITÁCORA
                            foreach (CLS_TaskResult_Info TaskResultInfo in TaskResultListInfo)
                            {
                                // With no log entries, every recorded result contributes a layout
                                // table built from its status name and message.
                                DataTable ItemTable = CLS_TellMe_BAL.GetTableLayout(DateToStringNumber(DateTime.Now), TaskResultInfo.Status.ToString(), TaskResultInfo.Message);

                                if (!ItemTable.Columns.Contains("VariableId"))
                                {
                                    ItemTable.Columns.Add("VariableId", typeof(int));
                                }

                                if (ItemTable.Rows.Count > 0)
                                {
                                    foreach (DataRow r in ItemTable.Rows)
                                    {
                                        r["VariableId"] = TaskInfo.Index;
                                    }
                                    ResultTable.Merge(ItemTable);
                                }
                            }
                        }
                    }

                    // The table is named Variables, and wrapping it in a data set named ServerZero
                    // gives the XML a fixed root element.
                    if (ResultTable.Rows.Count > 0)
                    {
                        //Convert DataTable to xml string
                        using (DataSet ds = new DataSet("ServerZero"))
                        {
                            ds.Tables.Add(ResultTable);
                            Request.Data = ds.GetXml();
                        }
                    }
                    else
                    {
                        throw new Exception("No se recibió la tabla necesaria para enviar la variable.");
                    }
                }

                return Request;
            }
            catch (Exception ex)
            {
                // Rethrows only the message text, so callers see the original text with a new
                // stack trace.
                throw new Exception(ex.Message);
            }
        }
        #endregion

        #region UTILITIES

        public bool ExecutedSuccessfully(Enumeradores.eTaskStatus status)
        {
            // OK and RETRY_OK are the only statuses counted as success. Retry counting,
            // occurrences, log flags, report rows and list results all rely on this.
            if(status == Enumeradores.eTaskStatus.OK || status == Enumeradores.eTaskStatus.RETRY_OK)
            {
                return true;
            }

            return false;
        }

        private bool IsScheduled(Enumeradores.eModoEjecucion ModoEjecucion)
        {
            // REINTENTO, REMOTO and any other mode count as not scheduled.
            switch (ModoEjecucion)
            {
                case Enumeradores.eModoEjecucion.PROGRAMADO:
                case Enumeradores.eModoEjecucion.LISTA_DE_TAREAS:
                case Enumeradores.eModoEjecucion.CONDICIONAL:
                    return true;
            }

            return false;
        }

        /// <summary>
        /// Builds a compact timestamp: whole days since the base date followed by the six-digit
        /// HHmmss time. Example: 2 days and 14:05:09 after the base gives 2 and 140509, so 2140509.
        /// The fixed six-digit tail keeps the day count separable. Times before the base use the
        /// absolute day count, so they give the same digits as the mirrored days after it.
        /// </summary>
        public static string DateToStringNumber(DateTime dateTime)
        {
            var since = dateTime - new DateTime(2020, 1, 1);
            return string.Format("{0}{1}", Math.Abs(since.Days), dateTime.ToString("HHmmss"));
        }
        #endregion
    }
}
