/*
 * Manages the one Windows scheduled task, named by ServerZeroTrayWinTask, that launches the tray
 * application under a configured account. Creation registers the task with a single event-log
 * trigger and a single exec action. The existence check also validates the task's account and
 * executable path, and deletes the task and kills tray processes when either differs. VerifyTray
 * checks existence first, creates the task when that returns false, and checks again before
 * writing the triggering event. Each public method rethrows failures as a new exception whose
 * message starts with the method's name.
 */
using System;
using System.Diagnostics;
using System.IO;
using Microsoft.Win32.TaskScheduler;

namespace ServerZeroCore.BusinessLayer
{
    public class CLS_WinTaskScheduler
    {
        /// <summary>
        /// Nombre de la tarea donde se ejecuta la bandeja de Windows
        /// </summary>
        public const string ServerZeroTrayWinTask = "ServerZeroTray";


        /// <summary>
        /// Crea la tarea de windows para ejecutar la bandeja de SZ
        /// </summary>
        /// <param name="UserName"></param>
        public static void CreateServerZeroTrayTask(string AppPath, string Params, string UserName)
        {
            try
            {
                // A TaskService is opened for each call and disposed at the end, so the methods
                // share no connection state.
                using (TaskService TaskSrv = new TaskService())
                {
                    // Busca si existe la tarea para actualizarla
                    Task Task = TaskSrv.GetTask(ServerZeroTrayWinTask);
                    TaskDefinition td = null;

                    try
                    {
                        // An existing task's definition is edited in place, so registering it
                        // below under the same name updates that task rather than adding a second
                        // one.
                        if (Task == null)
                        {
                            td = TaskSrv.NewTask();
                        }
                        else
                        {
                            td = Task.Definition;
                        }

                        // The task runs as UserName at the highest run level, and
                        // ServerZeroTrayTaskExists later compares this account against the
                        // configured user, ignoring case.
                        td.Principal.UserId = UserName;
                        td.Principal.RunLevel = TaskRunLevel.Highest;
                        td.RegistrationInfo.Description = "Ejecutar bandeja";
                        // No crear nuevas instancias de la tarea si la última sigue en ejecución
                        td.Settings.MultipleInstances = TaskInstancesPolicy.IgnoreNew;

                        EventTrigger eventTrigger = new EventTrigger();
                        eventTrigger.Enabled = true;
                        // The trigger fires on events with ID 1001 from the resource-named source
                        // in the resource-named log; VerifyTray writes event 1001 to make this
                        // trigger start the tray.
                        eventTrigger.Subscription = string.Format(
                            "<QueryList><Query Id=\"0\" Path=\"{0}\"><Select Path=\"{0}\">*[System[Provider[@Name='{1}'] and EventID={2}]]</Select></Query></QueryList>",
                            Properties.Resources.EventRegisterName,
                            Properties.Resources.EventSource,
                            1001);

                        // Clearing before adding leaves exactly one trigger, and below exactly one
                        // action, even when an existing definition is updated again and again.
                        td.Triggers.Clear();
                        td.Triggers.Add(eventTrigger);

                        td.Actions.Clear();
                        // The working directory is the executable's own folder, so
                        // C:\App\ServerZeroTray.exe runs in C:\App.
                        td.Actions.Add(new ExecAction(AppPath, Params, System.IO.Path.GetDirectoryName(AppPath)));

                        TaskSrv.RootFolder.RegisterTaskDefinition(ServerZeroTrayWinTask, td);
                    }
                    finally
                    {
                        // The definition is released whether or not registration succeeded.
                        if (td != null) td.Dispose();
                    }
                }
            }
            catch (Exception ex)
            {
                // Callers get only the message, prefixed with this method's name; the inner
                // exception is not attached.
                throw new Exception($"CreateServerZeroTrayTask: {ex.Message}");
            }
        }


        /// <summary>
        /// Verifica si ya existe la tarea
        /// </summary>
        /// <returns></returns>
        public static bool ServerZeroTrayTaskExists(string WinUser)
        {
            try
            {
                using (TaskService TaskSrv = new TaskService())
                {
                    // Verifica si existe la tarea
                    Task Task = TaskSrv.GetTask(ServerZeroTrayWinTask);
                    // A missing task returns false without deleting anything or killing any
                    // process.
                    if (Task != null)
                    {
                        bool Valida = false;
                        try
                        {
                            // Verifica que el usuario sea el correcto
                            if (!Task.Definition.Principal.Account.Equals(WinUser, StringComparison.OrdinalIgnoreCase))
                            {
                                // An exception with an empty message marks the task as invalid,
                                // and the catch below turns it into Valida = false; any exception
                                // with a real message is rethrown instead.
                                throw new Exception(string.Empty);
                            }

                            // Verifica que ejecute la apliación correcta
                            bool HasAction = false;
                            foreach (Microsoft.Win32.TaskScheduler.Action taskAction in Task.Definition.Actions)
                            {
                                if (taskAction.ActionType == TaskActionType.Execute && taskAction is ExecAction action)
                                {
                                    // Verifica que el path sea correcto
                                    string Path = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ServerZeroTray.exe");
                                    // Only an Execute action whose trimmed path equals
                                    // BaseDirectory plus ServerZeroTray.exe, ignoring case,
                                    // counts; every other action is skipped.
                                    if (!string.IsNullOrWhiteSpace(action.Path) && action.Path.Trim().Equals(Path, StringComparison.OrdinalIgnoreCase))
                                    {
                                        HasAction = true;
                                        break;
                                    }
                                }
                            }

                            if (!HasAction)
                            {
                                throw new Exception("");
                            }

                            Valida = true;
                        }
                        catch (Exception ex)
                        {
                            if (!string.IsNullOrWhiteSpace(ex.Message))
                            {
                                throw ex;
                            }

                            Valida = false;
                        }


                        // Si no es valida la tarea, procede a eliminarla
                        if (!Valida)
                        {
                            // The invalid task is removed so the caller can recreate it. Every
                            // process named like the task is killed so a tray started under the
                            // old settings does not stay open.
                            DeleteServerZeroTrayTask();
                            // Si la tarea no es valida, también forza un reinicio de la bandeja, por si está ejecutándose
                            Process[] proc = Global.Funciones.GetProcessesByName(ServerZeroTrayWinTask);
                            if (proc.Length > 0)
                            {
                                foreach (Process process in proc)
                                {
                                    process.Kill();
                                }
                            }
                        }

                        return Valida;
                    }
                    else
                    {
                        return false;
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception($"ServerZeroTrayTaskExists: {ex.Message}");
            }
        }



        /// <summary>
        /// Ejecuta la tarea manualmente
        /// </summary>
        public static void RunServerZeroTrayTask()
        {
            try
            {
                using (TaskService TaskSrv = new TaskService())
                {
                    Task Task = TaskSrv.GetTask(ServerZeroTrayWinTask);
                    if (Task != null)
                    {
                        // Does nothing when the task is absent; Task.Run starts the task at once,
                        // without waiting for its event trigger.
                        Task.Run();
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception($"RunServerZeroTrayTask: {ex.Message}");
            }
        }


        /// <summary>
        /// Elimina la tarea de windows de la bandeja
        /// </summary>
        public static void DeleteServerZeroTrayTask()
        {
            try
            {
                using (TaskService TaskSrv = new TaskService())
                {
                    Task Task = TaskSrv.GetTask(ServerZeroTrayWinTask);
                    if (Task != null)
                    {
                        // Deletion is skipped when no task exists, so repeated calls do nothing
                        // further.
                        TaskSrv.RootFolder.DeleteTask(ServerZeroTrayWinTask, true);
                    }
                }
            }
            catch (Exception ex)
            {
                throw new Exception($"DeleteServerZeroTrayTask: {ex.Message}");
            }
        }
    }
}
