namespace ServerZeroCore.EntityObjects
{
    /// <summary>
    /// Service settings: listening port, remote ServerZero to report to, and the Windows user of the tray.
    /// </summary>
    public class CLS_GeneralConfig_Info
    {
        public int ServicePort { get; set; }
        public string ClientHostName { get; set; }
        public int ClientPort { get; set; }
        public bool IsMonitorable { get; set; }
        public string WinUser { get; set; }
        public string ClientAlias { get; set; }
    }
}
