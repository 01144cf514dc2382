namespace ServerZeroCore.EntityObjects
{
    /// <summary>
    /// SMTP settings used by the e-mail tasks.
    /// </summary>
    public class CLS_EmailConfig_Info
    {
        public string Key { get; set; }
        public string Server { get; set; }
        public int Port { get; set; }
        public string Login { get; set; }
        public string Password { get; set; }
        public bool EnableSSL { get; set; }
    }
}
