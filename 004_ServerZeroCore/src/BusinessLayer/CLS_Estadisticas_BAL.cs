/*
 * Reports this product's license check to a remote statistics service and keeps a local copy of
 * the last check time, which reads fall back on when the service cannot answer. SendStatistics
 * loads the shared license CONFIG if needed and submits a record keyed by a SHA-256 hash of the
 * program serial key. It then writes the check time to TEMP/LastVerify.date.
 * GetLastProductVerification asks the service for the last check of this program and hash, and
 * uses the local file when the license file or serial key is missing, the call throws, or the
 * service returns DateTime.MinValue. Both methods read, and may replace, the static CONFIG that
 * other classes also use.
 */
using LORVAVEX.EVRERA;
using static ServerZeroCore.Global.Authorization;
using ServerZeroCore.StatisticalService;
using System;
using System.IO;
using System.Windows.Forms;
using static LicenseCore.GLOBAL;

namespace ServerZeroCore.BusinessLayer
{
    internal class CLS_Estadisticas_BAL
    {
        #region Fields

        private const string LastVerifyDateFileName = "LastVerify.date";
        /// <summary>
        /// Folder under the application base directory; writing and reading of the date file both
        /// resolve through it, so they always agree on the path.
        /// </summary>
        private readonly string TempPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TEMP");

        #endregion

        #region Public Methods

        /// <summary>
        /// check_date becomes both the submitted FechaVerificacion and the text stored locally. The
        /// file is written only after SubmitCheck returns, so a failed submission leaves the
        /// previous local date in place.
        /// </summary>
        public void SendStatistics(DateTime check_date)
        {
            try
            {
                // evita conectarse al servicio de estadisticas si no encuentra la licencia de producto
                if (!File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ServerZero.sys")))
                    return;

                // inicializa CONFIG si no está cargado
                if (CONFIG == null || string.IsNullOrWhiteSpace(CONFIG.License))
                {
                    // Reloads license settings when CONFIG is absent or has no License;
                    // ProgramCode is assigned after Load, so it is "ServerZero" whatever was
                    // loaded.
                    CONFIG = new LicenseCore.EntityObjects.CLS_LicenseConfig_Info("ServerZero");
                    CONFIG.Load();
                    CONFIG.ProgramCode = "ServerZero";
                }

                // Without a serial key there is nothing to hash, so nothing is sent and no date is
                // written.
                if (string.IsNullOrWhiteSpace(CONFIG.ProgramSerialKey))
                    return;

                // Crea la informacion del estatus del producto
                CLS_ProductCheck_Info obj_entradaProducto = new CLS_ProductCheck_Info
                {
                    Hash = Funciones.GetHash_SHA256(CONFIG.ProgramSerialKey),
                    Producto = CONFIG.ProgramCode,
                    LicenciaMinetra = CONFIG.License,
                    LicenciaProducto = CONFIG.ProgramSerialKey,
                    FechaVerificacion = check_date,
                    Referencia = SystemInformation.ComputerName
                };

                // solicita guardar la informacion de estatus de producto
                StatisticalServiceCredentials objCredenciales = new StatisticalServiceCredentials();
                // A new credentials object and service client are built on each call; nothing is
                // cached between calls.
                CLS_StatisticalService obj_estadisticas = new CLS_StatisticalService(objCredenciales.Username, objCredenciales.Password);
                obj_estadisticas.SubmitCheck(obj_entradaProducto);

                // Guarda fecha en archivo local
                string lastVerifyDateFile = Path.Combine(TempPath, LastVerifyDateFileName);
                // Creates TEMP on first use so the write below does not fail on a missing
                // directory.
                if (!Directory.Exists(TempPath))
                    Directory.CreateDirectory(TempPath);
                // Second precision only: fractions of a second are dropped. The same 10000d value
                // is passed to the matching read in GetLastLocalProductVerificationDate.
                Global.Funciones.FileWriteAllText(lastVerifyDateFile, check_date.ToString("yyyy-MM-dd HH:mm:ss"), 10000d);
            }
            catch (Exception ex)
            {
                // Any failure, including one from the service, is rethrown with the method name
                // prefixed and the original kept as the inner exception.
                throw new Exception("SendStatistics: " + ex.Message, ex);
            }
        }

        /// <summary>
        /// Returns DateTime.MinValue when neither the service nor the file yields a date; the
        /// monitor's CheckStatistics then sends at once.
        /// </summary>
        public DateTime GetLastProductVerification()
        {
            try
            {
                // evita conectarse al servicio de estadisticas si no encuentra la licencia de producto
                if (!File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ServerZero.sys")))
                    return GetLastLocalProductVerificationDate();

                // inicializa CONFIG si no está cargado
                if (CONFIG == null || string.IsNullOrWhiteSpace(CONFIG.License))
                {
                    CONFIG = new LicenseCore.EntityObjects.CLS_LicenseConfig_Info("ServerZero");
                    CONFIG.Load();
                    CONFIG.ProgramCode = "ServerZero";
                }

                if (string.IsNullOrWhiteSpace(CONFIG.ProgramSerialKey))
                    return GetLastLocalProductVerificationDate();

                // obtiene de datos de verificacion del producto
                DateTime lastCheck = DateTime.MinValue;
                // This inner catch absorbs every service error, so a network failure falls through
                // to the local date instead of reaching the outer handler.
                try
                {
                    var objCredenciales = new StatisticalServiceCredentials();
                    CLS_StatisticalService obj_estadisticas = new CLS_StatisticalService(objCredenciales.Username, objCredenciales.Password);
                    lastCheck = obj_estadisticas.GetLastProductVerification(CONFIG.ProgramCode, Funciones.GetHash_SHA256(CONFIG.ProgramSerialKey));
                    // MinValue from the service is treated as "no record", not as a date to
                    // return.
                    if (lastCheck != DateTime.MinValue)
                        return lastCheck;
                }
                catch { }

                lastCheck = GetLastLocalProductVerificationDate();
                return lastCheck;
            }
            catch (Exception ex)
            {
                // Only the message is kept here; unlike SendStatistics, the original exception is
                // not attached.
                throw new Exception("GetLastProductVerification: " + ex.Message);
            }
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Never throws: a missing, unreadable or unparsable file gives DateTime.MinValue, because
        /// a failed TryParse leaves lastCheck at its default.
        /// </summary>
        private DateTime GetLastLocalProductVerificationDate()
        {
            try
            {
                DateTime lastCheck = DateTime.MinValue;
                string lastVerifyDateFile = Path.Combine(TempPath, LastVerifyDateFileName);
                if (File.Exists(lastVerifyDateFile))
                    DateTime.TryParse(Global.Funciones.FileReadAllText(lastVerifyDateFile, 10000d), out lastCheck);
                return lastCheck;
            }
            catch
            {
                return DateTime.MinValue;
            }
        }

        #endregion
    }
}
