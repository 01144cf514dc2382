using ServerZeroCore.DataLayer;
using ServerZeroCore.EntityObjects;

namespace ServerZeroCore.BusinessLayer
{
    /// <summary>
    /// The configuration as the window and the service use it; the logic is in CLS_Configuration_DAL,
    /// these members only give it the names its callers use.
    /// </summary>
    public class CLS_Configuration_BAL : CLS_Configuration_DAL
    {
        public CLS_Configuration_BAL() { }

        public CLS_Configuration_BAL(string ConfigurationPath) : base(ConfigurationPath) { }

        public CLS_EmailConfig_Info GetEntityEmailConfig() => GetEntityMailConfig();

        public CLS_EmailConfig_Info GetEntityEmailConfig(DS_Configuration.EmailConfigRow EmailConfigRow) => GetEntityMailConfig(EmailConfigRow);

        public bool DeleteEmailTemplate(string EmailTemplateKey) => DeletEmailTemplate(EmailTemplateKey);

        /// <summary>
        /// Inserts the schedule when it has no Key yet, otherwise updates it; returns its Key.
        /// </summary>
        public string SaveScheduledTask(CLS_ScheduledTask_Info ScheduledTaskInfo) =>
            string.IsNullOrWhiteSpace(ScheduledTaskInfo.Key) ? InsertScheduledTask(ScheduledTaskInfo) : UpdateScheduledTask(ScheduledTaskInfo);

        public bool EnableScheduledTask(string ScheduledTaskKey) => EnableScheduledTask(ScheduledTaskKey, true);

        public bool DisableScheduledTask(string ScheduledTaskKey) => EnableScheduledTask(ScheduledTaskKey, false);
    }
}
