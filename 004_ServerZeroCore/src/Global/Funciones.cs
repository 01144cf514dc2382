using ServerZeroCore.BusinessLayer;
using ServerZeroCore.BusinessLayer.Common;
using ServerZeroCore.EntityObjects;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.DirectoryServices.AccountManagement;
using System.IO;
using System.Linq;
using System.Management;
using System.Net.Mail;
using System.Net.NetworkInformation;
using System.Threading;
using static ServerZeroCore.Global.Enumeradores;

namespace ServerZeroCore.Global
{
    public static class Funciones
    {
        private static bool IsWindows => Environment.OSVersion.Platform == PlatformID.Win32NT;

        #region Log

        public static void Log(string Message, EventLogEntryType EntryType) => Log(Message, EntryType, 0);

        /// <summary>
        /// Writes to the console and to the event log of the service; a failing event log is ignored.
        /// </summary>
        public static void Log(string Message, EventLogEntryType EntryType, int EventId)
        {
            Console.WriteLine($"{DateTime.Now:yyyy-MM-dd HH:mm:ss} {EntryType}: {Message}");
            try
            {
                EventLogWriteEntry(Message, EntryType, EventId);
            }
            catch { }
        }

        /// <summary>
        /// Writes an entry under source Resources.EventSource in log Resources.EventRegisterName (created when missing).
        /// </summary>
        public static void EventLogWriteEntry(string Message, EventLogEntryType EntryType, int EventId)
        {
            string source = Properties.Resources.EventSource;
            if (!EventLog.SourceExists(source))
                EventLog.CreateEventSource(source, Properties.Resources.EventRegisterName);
            EventLog.WriteEntry(source, Message, EntryType, EventId);
        }

        #endregion

        public static string GenerateId() => Guid.NewGuid().ToString();

        #region Descriptions

        private static bool IsMonitoringType(eTipoTarea TaskType) =>
            TaskType == eTipoTarea.MONITOREAR_APLICACION || TaskType == eTipoTarea.MONITOREAR_BASE_DE_DATOS || TaskType == eTipoTarea.MONITOREAR_EQUIPO_EN_RED;

        /// <summary>
        /// Text of a result: monitoring tasks say available / not available.
        /// </summary>
        public static string GetStatusDescription(eTaskStatus Status, eTipoTarea TaskType)
        {
            switch (Status)
            {
                case eTaskStatus.OK: return IsMonitoringType(TaskType) ? "Disponible" : "Ejecutada correctamente";
                case eTaskStatus.ERROR: return IsMonitoringType(TaskType) ? "No disponible" : "Error";
                case eTaskStatus.RETRY_OK: return IsMonitoringType(TaskType) ? "Disponible después de reintentar" : "Ejecutada correctamente después de reintentar";
                case eTaskStatus.TIME_OUT: return "Tiempo de espera agotado";
                default: return "Sin definir";
            }
        }

        /// <summary>
        /// Text of the condition of a conditional task: NONE means always.
        /// </summary>
        public static string GetConditionDescription(eTaskStatus Condition, eTipoTarea TaskType) =>
            Condition == eTaskStatus.NONE ? "Siempre" : $"Cuando el resultado sea: {GetStatusDescription(Condition, TaskType)}";

        /// <summary>
        /// A monitoring task, or a task list whose tasks are all monitoring tasks.
        /// </summary>
        public static bool IsMonitoringTask(CLS_Configuration_BAL ConfigurationBal, CLS_Task_Info TaskInfo)
        {
            if (TaskInfo == null) return false;
            if (TaskInfo.TaskType != eTipoTarea.LISTA_DE_TAREAS) return IsMonitoringType(TaskInfo.TaskType);
            return TaskInfo.TasksList != null && TaskInfo.TasksList.Count > 0
                && TaskInfo.TasksList.All(x => x.TaskKey != TaskInfo.Key && IsMonitoringTask(ConfigurationBal, ConfigurationBal.GetEntityTask(x.TaskKey)));
        }

        #endregion

        #region Task helpers

        /// <summary>
        /// Sends the template (Receivers and CC separated by ';', ',' or new lines) through the SMTP server of the configuration.
        /// </summary>
        public static bool SendMail(CLS_EmailConfig_Info EmailConfig, CLS_EmailTemplate_Info EmailTemplate, List<string> Attachments)
        {
            if (EmailConfig == null) throw new Exception("No se ha configurado el servidor de correo.");
            if (EmailTemplate == null) throw new Exception("No se encontró la plantilla de correo.");

            char[] separators = { ';', ',', '\r', '\n' };
            using (var message = new MailMessage { From = new MailAddress(EmailConfig.Login), Subject = EmailTemplate.Subject, Body = EmailTemplate.Body, IsBodyHtml = true })
            using (var client = new SmtpClient(EmailConfig.Server, EmailConfig.Port) { EnableSsl = EmailConfig.EnableSSL })
            {
                foreach (var address in (EmailTemplate.Receivers ?? "").Split(separators, StringSplitOptions.RemoveEmptyEntries)) message.To.Add(address.Trim());
                foreach (var address in (EmailTemplate.CC ?? "").Split(separators, StringSplitOptions.RemoveEmptyEntries)) message.CC.Add(address.Trim());
                foreach (var file in (Attachments ?? new List<string>()).Where(File.Exists)) message.Attachments.Add(new Attachment(file));
                if (!string.IsNullOrEmpty(EmailConfig.Login)) client.Credentials = new System.Net.NetworkCredential(EmailConfig.Login, EmailConfig.Password);
                client.Send(message);
            }
            return true;
        }

        public static string BuildSQLConnectionString(string Server, string User, string Password, string DataBase) =>
            LORVAVEX.EVRERA.DataAccess.SqlHelper.BuildSQLConnectionString(Server, User, Password, DataBase);

        /// <summary>
        /// Pings the host; Message tells why it is not available.
        /// </summary>
        public static bool IsHostAvailable(string HostName, out string Message, int TimeOut)
        {
            Message = string.Empty;
            try
            {
                using (var ping = new Ping())
                {
                    // Mono pings an empty name as a local address; .NET refuses it.
                    if (string.IsNullOrEmpty(HostName)) throw new ArgumentNullException("hostNameOrAddress");
                    var reply = ping.Send(HostName, TimeOut);
                    if (reply.Status == IPStatus.Success) return true;
                    Message = $"El equipo {HostName} no respondió: {reply.Status}";
                }
            }
            catch (Exception ex)
            {
                Message = $"El equipo {HostName} no respondió: {ex.GetBaseException().Message}";
            }
            return false;
        }

        /// <summary>
        /// Files beside FilePath named like it (Name*.ext), newest version first.
        /// </summary>
        public static List<FileVersionInfo> GetVersions(string FilePath)
        {
            string directory = Path.GetDirectoryName(Path.GetFullPath(FilePath));
            if (!Directory.Exists(directory)) return new List<FileVersionInfo>();
            return Directory.GetFiles(directory, Path.GetFileNameWithoutExtension(FilePath) + "*" + Path.GetExtension(FilePath))
                .Select(FileVersionInfo.GetVersionInfo)
                .OrderByDescending(x => Version.TryParse(x.FileVersion, out var v) ? v : new Version())
                .ThenByDescending(x => File.GetLastWriteTime(x.FileName))
                .ToList();
        }

        /// <summary>
        /// ServerZero.exe EXEC &lt;application&gt; [parameters...]: starts the application, as the tray does for 'run application' tasks.
        /// </summary>
        public static void ExecuteTaskApplication()
        {
            string[] args = Environment.GetCommandLineArgs();
            if (args.Length < 3) throw new Exception("No se recibió la aplicación a ejecutar.");
            CLS_ApplicationLauncher.Start(args[2], string.Join(" ", args.Skip(3).Select(x => x.Contains(" ") ? $"\"{x}\"" : x)));
        }

        #endregion

        #region Files

        /// <summary>
        /// Retries while the file is locked by another process, for up to TimeOut milliseconds.
        /// </summary>
        private static T RetryFileAccess<T>(Func<T> Access, double TimeOut)
        {
            DateTime limit = DateTime.Now.AddMilliseconds(TimeOut);
            while (true)
            {
                try
                {
                    return Access();
                }
                catch (IOException) when (DateTime.Now < limit)
                {
                    Thread.Sleep(50);
                }
            }
        }

        public static string FileReadAllText(string FilePath, double TimeOut) => RetryFileAccess(() => File.ReadAllText(FilePath), TimeOut);

        public static void FileWriteAllText(string FilePath, string Text, double TimeOut) => RetryFileAccess(() => { File.WriteAllText(FilePath, Text); return true; }, TimeOut);

        public static void FileAppendAllText(string FilePath, string Text, double TimeOut) => RetryFileAccess(() => { File.AppendAllText(FilePath, Text); return true; }, TimeOut);

        #endregion

        #region Processes and Windows users

        /// <summary>
        /// Processes of a program; under Mono a .NET program runs as "mono", so there its command line (Name.exe) tells it.
        /// </summary>
        public static Process[] GetProcessesByName(string Name)
        {
            if (IsWindows) return Process.GetProcessesByName(Name);
            string ReadCommandLine(int Id) { try { return File.ReadAllText($"/proc/{Id}/cmdline"); } catch { return string.Empty; } }
            // A process that ends during the scan has no name any more: it is skipped.
            bool Named(Process x) { try { return x.ProcessName == Name; } catch (InvalidOperationException) { return false; } }
            return Process.GetProcesses().Where(x => Named(x) || ReadCommandLine(x.Id).Contains(Name + ".exe\0")).ToArray();
        }

        /// <summary>
        /// Waits for the end of a process started by another one (Mono's WaitForExit returns at once for those); -1 waits forever.
        /// </summary>
        public static bool WaitForExit(Process Process, int Milliseconds)
        {
            DateTime limit = Milliseconds < 0 ? DateTime.MaxValue : DateTime.Now.AddMilliseconds(Milliseconds);
            while (!Process.HasExited)
            {
                if (DateTime.Now >= limit) return false;
                Thread.Sleep(100);
            }
            return true;
        }

        /// <summary>
        /// Whether the account exists (on Windows through the machine or domain; elsewhere in /etc/passwd).
        /// </summary>
        public static bool WinUserExists(string Domain, string UserName)
        {
            if (!IsWindows)
                return File.ReadAllLines("/etc/passwd").Any(x => x.StartsWith(UserName + ":"));
            return WindowsUserExists(Domain, UserName);
        }

        // Apart, so that Mono (which lacks AccountManagement) never loads it.
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.NoInlining)]
        private static bool WindowsUserExists(string Domain, string UserName)
        {
            bool local = Domain == "." || Domain.Equals(Environment.MachineName, StringComparison.OrdinalIgnoreCase);
            using (var context = local ? new PrincipalContext(ContextType.Machine) : new PrincipalContext(ContextType.Domain, Domain))
            using (var user = UserPrincipal.FindByIdentity(context, UserName))
                return user != null;
        }

        /// <summary>
        /// Owner of a process as DOMAIN\user.
        /// </summary>
        public static string GetProcessUserName(int ProcessId)
        {
            if (!IsWindows)
            {
                string uid = File.ReadAllLines($"/proc/{ProcessId}/status").First(x => x.StartsWith("Uid:")).Split('\t')[1];
                string user = File.ReadAllLines("/etc/passwd").Select(x => x.Split(':')).First(x => x[2] == uid)[0];
                return $"{Environment.UserDomainName}\\{user}";
            }

            using (var searcher = new ManagementObjectSearcher($"SELECT * FROM Win32_Process WHERE ProcessId = {ProcessId}"))
                foreach (ManagementObject process in searcher.Get())
                {
                    var owner = new object[2];
                    if (Convert.ToInt32(process.InvokeMethod("GetOwner", owner)) == 0)
                        return $"{owner[1]}\\{owner[0]}";
                }
            return null;
        }

        #endregion
    }
}
