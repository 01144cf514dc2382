using System;

namespace ServerZeroCore.EntityObjects
{
    /// <summary>
    /// Installation and demo dates kept in the registry. The dates are kept in local time: JSON gives them back as UTC.
    /// </summary>
    public class CLS_Install_Info
    {
        private DateTime m_InstallationDate, m_DemoEndDate, m_LastVerificationDate;
        public DateTime InstallationDate { get => m_InstallationDate; set => m_InstallationDate = Local(value); }
        public DateTime DemoEndDate { get => m_DemoEndDate; set => m_DemoEndDate = Local(value); }
        public DateTime LastVerificationDate { get => m_LastVerificationDate; set => m_LastVerificationDate = Local(value); }
        public bool Registered { get; set; }
        public bool DemoIsAvailable => DateTime.Now <= DemoEndDate;

        private static DateTime Local(DateTime value) => value.Kind == DateTimeKind.Utc ? value.ToLocalTime() : value;
    }
}
