using ServerZeroCore.EntityObjects;
using ServerZeroCore.Global;
using System;
using System.Diagnostics;
using System.IO;
using System.Threading;

namespace ServerZeroCore.BusinessLayer
{
    /// <summary>
    /// Keeps the tray helper alive under the configured Windows account; it is started indirectly
    /// through a scheduled task fired by an event log entry, not launched from the service.
    /// </summary>
    public class CLS_Tray_BAL
    {
        /// <summary>
        /// Busca el proceso de la aplicación bandeja. Retorna null cuando no lo encuentra
        /// </summary>
        /// <returns></returns>
        private static Process GetTrayProcess()
        {
            try
            {
                Process[] procs = Funciones.GetProcessesByName("ServerZeroTray");
                // Only the first match is used when several processes share the name; the rest are
                // neither checked nor killed.
                return procs.Length > 0 ? procs[0] : null;
            }
            catch (Exception ex)
            {
                // The rethrow keeps only the message with a prefix, so the original stack trace
                // and exception type are lost.
                throw new Exception("GetTrayProcess: " + ex.Message);
            }
        }


        /// <summary>
        /// Verifica si la aplicación bandeja está ejecutándose, y si no verifica algunas configuraciones, crea la tarea y verifica su correcta ejecución
        /// </summary>
        public static void VerifyTray(CLS_Configuration_BAL ConfigurationBal)
        {
            // With the helper running, only the owning account is checked, and the configuration
            // is not required; without it, every precondition below must hold or an exception is
            // thrown.
            Process trayProccess = GetTrayProcess();
            if (trayProccess == null)
            {
                // Valida que el path de las aplicaciones sea correcto
                string Path = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ServerZeroTray.exe");
                // The executable must sit next to this assembly; the task action is later compared
                // against this same path, so both must stay in step.
                if (!File.Exists(Path))
                {
                    throw new Exception($"No se encontró la aplicación \"{Path}\".");
                }


                // Valida que existan configuraciones generales
                if (ConfigurationBal == null) throw new Exception("No se pudo cargar la configuración general.");
                CLS_GeneralConfig_Info GConfig = ConfigurationBal.GetEntityGeneralConfig();
                if (GConfig == null || string.IsNullOrWhiteSpace(GConfig.WinUser))
                {
                    throw new Exception($"Falta configurar el nombre del usuario que ejecutará las aplicaciones.");
                }


                // Valida que el nombre de usuario tenga el formato Domain\User
                string[] Winuser = GConfig.WinUser.Split('\\');
                // A value with no backslash fails here; extra backslashes pass, and only the first
                // two segments are used.
                if (Winuser.Length < 2)
                {
                    throw new Exception($"El nombre de usuario \"{GConfig.WinUser}\" no tiene el formato correcto (Domain\\Name)");
                }

                // Verifica que el nombre de usuario exista en Windows
                if (!Funciones.WinUserExists(Winuser[0], Winuser[1]))
                {
                    throw new Exception($"El usuario <{GConfig.WinUser}> no existe en Windows.");
                }


                // The task is created only when the validity check fails, and the check runs again
                // after creating it so a task that does not validate ends in an error instead of
                // an event that fires nothing.
                bool TaskOk = false;

                // Verifica si existe la tarea de Windows
                if (CLS_WinTaskScheduler.ServerZeroTrayTaskExists(GConfig.WinUser))
                {
                    TaskOk = true;
                }
                else
                {
                    // Si no existe la tarea la crea
                    CLS_WinTaskScheduler.CreateServerZeroTrayTask(Path, string.Empty, GConfig.WinUser);

                    // Verifica que se haya creado la tarea
                    if (CLS_WinTaskScheduler.ServerZeroTrayTaskExists(GConfig.WinUser))
                    {
                        TaskOk = true;
                    }
                }


                // Event ID 1001 must match the ID in the task's event trigger subscription,
                // otherwise the entry starts nothing.
                if (TaskOk)
                {
                    // Escribe un evento en el registro de Windows para Abrir la bandeja
                    Funciones.EventLogWriteEntry(
                        "Abrir bandeja de ServerZero",
                        EventLogEntryType.Information,
                        1001);
                }
                else
                {
                    throw new Exception($"No fue posible crear la tarea de windows \"{CLS_WinTaskScheduler.ServerZeroTrayWinTask}\".");
                }


                // Waits up to 30 seconds, polling every 500 ms, for the task to start the helper;
                // on timeout the task and event stay in place.
                DateTime Timeout = DateTime.Now.AddSeconds(30);
                while (true)
                {
                    trayProccess = GetTrayProcess();
                    if (trayProccess != null)
                    {
                        // La bandeja acaba de abrir, por lo que no se puede hacer nada más
                        break;
                    }
                    else
                    {
                        if (DateTime.Now > Timeout)
                        {
                            throw new Exception("La bandeja de ServerZero tardó mucho en abrir.");
                        }
                        else
                        {
                            Thread.Sleep(500);
                        }
                    }
                }
            }
            else
            {
                // La aplicación bandeja ya está abierta
                // Verifica si el usuario es el correcto, y si no la elimina
                if (ConfigurationBal != null)
                {
                    CLS_GeneralConfig_Info GConfig = ConfigurationBal.GetEntityGeneralConfig();
                    if (GConfig != null && !string.IsNullOrWhiteSpace(GConfig.WinUser))
                    {
                        string UserActual = Funciones.GetProcessUserName(trayProccess.Id);
                        // The comparison is case-insensitive, so the configured value must use the
                        // same Domain\User form that the owner lookup returns.
                        if (!GConfig.WinUser.Equals(UserActual, StringComparison.OrdinalIgnoreCase))
                        {
                            // The process is only killed here; it is not restarted in this call,
                            // so a later VerifyTray call is needed to start it under the correct
                            // account.
                            if (!trayProccess.HasExited) trayProccess.Kill();
                        }
                    }
                }
            }
        }
    }
}
