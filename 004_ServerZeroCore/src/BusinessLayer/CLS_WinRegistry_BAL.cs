using Microsoft.Win32;
using LORVAVEX.EVRERA.BusinessLayer;
using LORVAVEX.EVRERA.Components;
using ServerZeroCore.EntityObjects;
using ServerZeroCore.Global;
using System;
using System.Diagnostics;

namespace ServerZeroCore.BusinessLayer
{
    /// <summary>
    /// Trial data is stored as one encrypted JSON string under the value "reg" in HKLM, so writing
    /// it requires rights to that hive.
    /// </summary>
    public class CLS_WinRegistry_BAL
    {
        /// <summary>
        /// Registro donde se almacenan datos de registro o demo
        /// </summary>
        private const string RegPath = @"SOFTWARE\NTE\SRV0";



        /// <summary>
        /// Obtiene la información en el registro de Windows de la version demo
        /// </summary>
        /// <returns></returns>
        public static CLS_Install_Info GetDemoInfo()
        {
            try
            {
                // The key is opened writable even for reading, so reading also fails without write
                // rights; that failure is logged and yields null.
                RegistryKey mykey = Registry.LocalMachine.OpenSubKey(RegPath, true);
                if (mykey != null)
                {
                    string InstallInfo = (string)mykey.GetValue("reg", "");
                    // A missing or blank value counts as no trial data, the same as a missing key.
                    if (string.IsNullOrWhiteSpace(InstallInfo))
                    {
                        return null;
                    }
                    else
                    {
                        // Desencripta la información
                        InstallInfo = CLS_AES.Decrypt(InstallInfo);
                        // Deserializa JSON a entidad
                        CLS_Install_Info ii = CLS_Json.DeserializeObject(InstallInfo, typeof(CLS_Install_Info)) as CLS_Install_Info;
                        // Valida que los datos grabados en el registro sean correctos
                        if (ii.InstallationDate == DateTime.MinValue || ii.DemoEndDate == DateTime.MinValue || ii.LastVerificationDate == DateTime.MinValue)
                            ii = null;
                        return ii;
                    }
                }
                else
                {
                    return null;
                }
            }
            catch (Exception ex)
            {
                // Every failure, including decryption or parse errors, is logged and returns null,
                // so callers cannot tell corrupt data from absent data.
                string msg = "GetDemoInfo: " + ex.Message;
                Console.WriteLine(msg);
                Funciones.Log(msg, EventLogEntryType.Error, 0);
                return null;
            }
        }

        /// <summary>
        /// Salva la información del demo en el registro de Windows
        /// </summary>
        /// <param name="DemoInfo"></param>
        public static void SaveDemoInfo(CLS_Install_Info DemoInfo)
        {
            try
            {
                RegistryKey mykey = Registry.LocalMachine.OpenSubKey(RegPath, true);
                // Nothing is written when the key does not exist; RegisterDemoInfo must create it
                // first.
                if (mykey != null)
                {
                    // Serializa la entidad en JSON
                    string Json = CLS_Json.SerializeObject(DemoInfo);
                    // Encripta la cadena
                    Json = CLS_AES.Encrypt(Json);
                    // Inserta en el registro de Windows
                    mykey.SetValue("reg", Json, RegistryValueKind.String);
                }
            }
            catch (Exception ex)
            {
                string msg = "SaveDemoInfo: " + ex.Message;
                Console.WriteLine(msg);
                Funciones.Log(msg, EventLogEntryType.Error, 0);
            }
        }

        /// <summary>
        /// Guarda el registro de la clave de versión demo
        /// </summary>
        public static void RegisterDemoInfo()
        {
            try
            {
                RegistryKey mykey = Registry.LocalMachine.OpenSubKey(RegPath, true);
                // An existing key, even with no "reg" value, is never overwritten, so the trial
                // start date is set only once.
                if (mykey != null)
                {
                    // Ya existe el registro
                    return;
                }
                RegistryKey key = Registry.LocalMachine.CreateSubKey(RegPath, true);

                CLS_Install_Info DemoInfo = new CLS_Install_Info() { InstallationDate = DateTime.Now };
                // The trial lasts 30 days from installation; for example, an install on day 1 ends
                // on day 31 at the same time of day.
                DemoInfo.DemoEndDate = DemoInfo.InstallationDate.AddDays(30);
                DemoInfo.LastVerificationDate = DemoInfo.InstallationDate;

                // Serializa la entidad en JSON
                string Json = CLS_Json.SerializeObject(DemoInfo);
                // Encripta la cadena
                Json = CLS_AES.Encrypt(Json);
                // Inserta en el registro de Windows
                key.SetValue("reg", Json, RegistryValueKind.String);
            }
            catch (Exception ex)
            {
                // The log prefix names SaveDemoInfo although this method is RegisterDemoInfo.
                string msg = "SaveDemoInfo: " + ex.Message;
                Console.WriteLine(msg);
                Funciones.Log(msg, EventLogEntryType.Error, 0);
            }
        }
    }
}
