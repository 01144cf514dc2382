/*
 * Starts the application after making sure a license is loaded, checked and, if needed,
 * registered. It then either runs one command-line option and exits, or opens the main window.
 * Main calls ApplicationEvents first, which calls LoadLicense to fill the shared
 * LicenseCore.GLOBAL.CONFIG; LicenseIsValid and RegisterLicense then read and update that same
 * object, and RegisterLicense is the step here that saves it. Several paths end the process
 * through Environment.Exit, so the main window opens only when licensing passed and no option
 * argument was given.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace ServerZero
{
    static class Program
    {
        [STAThread]
        static void Main()
        {
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);

            // This must run before the DEMO check below, because it creates and fills the license
            // configuration that the check reads.
            ApplicationEvents();

            string TextoForma = "ServerZero";

            // An empty ProgramSerialKey adds the demo mark to the window title, for example after
            // the user skipped program registration in RegisterLicense.
            if (LicenseCore.GLOBAL.CONFIG == null || string.IsNullOrWhiteSpace(LicenseCore.GLOBAL.CONFIG.ProgramSerialKey))
                TextoForma += " (DEMO)";

            ServerZero.Forms.MainForm frmMain = new ServerZero.Forms.MainForm();

            frmMain.Text = TextoForma;
            Application.Run(frmMain);
        }

        static void ApplicationEvents()
        {
            try
            {
                LoadLicense();

                // An empty License, which LoadLicense forces on a machine with no stored address,
                // always leads to registration. Otherwise the stored license is checked, and
                // registration runs only if that check fails.
                if (string.IsNullOrWhiteSpace(LicenseCore.GLOBAL.CONFIG.License))
                    RegisterLicense();
                else
                {
                    if (!LicenseIsValid())
                        RegisterLicense();
                }

                // Element 0 is the program's own file name, so a length above 1 means at least one
                // user argument. The first becomes the option name and the rest its parameters;
                // for example, "X a b" runs option X with Parameters ["a","b"].
                string[] args = Environment.GetCommandLineArgs();

                if (args.Length > 1)
                {
                    ServerZero.Classes.CLS_MenuOptions ImlementOption = new ServerZero.Classes.CLS_MenuOptions();

                    ImlementOption.Parameters = new List<string>();
                    if (args.Length > 2)
                        for (int i = 2; i < args.Length; i++)
                        {
                            ImlementOption.Parameters.Add(args[i]);
                        }

                    ImlementOption.PerformOption(args[1]);

                    Environment.Exit(0);
                }
            }
            catch (Exception ex)
            {
                // Any exception raised during licensing or while running the option ends the
                // process after this warning, so Main never continues past a failed startup.
                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                Environment.Exit(0);
            }
        }

        /// <summary>
        /// Carga o inicializa la configuración de licenciamiento.
        /// </summary>
        static void LoadLicense()
        {
            // The configuration is created and loaded at each start. ProgramCode is then
            // overwritten with the resource name, so it matches this build even if the stored
            // value differs.
            LicenseCore.GLOBAL.CONFIG = new LicenseCore.EntityObjects.CLS_LicenseConfig_Info(ServerZero.Properties.Resources.AssemblyName); //Cargue la configuración de licenciamiento.
            LicenseCore.GLOBAL.CONFIG.Load();

            LicenseCore.GLOBAL.CONFIG.ProgramCode = ServerZero.Properties.Resources.AssemblyName; //Por si cambiaron el código del programa en las propiedades del proyecto

            // With no stored address, the stored License and ProgramSerialKey are discarded and
            // the current address is recorded. The caller then sees an empty License and starts
            // registration.
            if (string.IsNullOrWhiteSpace(LicenseCore.GLOBAL.CONFIG.PcMac))
            {
                LicenseCore.GLOBAL.CONFIG.License = string.Empty;
                LicenseCore.GLOBAL.CONFIG.ProgramSerialKey = string.Empty;
                LicenseCore.GLOBAL.CONFIG.PcMac = LicenseCore.GLOBAL.PhysicalAddress;
            }
        }

        /// <summary>
        /// Procedimiento de registro de licencia.
        /// </summary>
        static void RegisterLicense()
        {
            string PcMac = string.Empty;

            LicenseCore.BusinessLayer.CLS_LicenseServiceProxy LicenseServiceProxy = new LicenseCore.BusinessLayer.CLS_LicenseServiceProxy();

            LicenseCore.EntityObjects.CLS_LicenseInfo LicenseInfo = null;

            // Cancelling this dialog, or closing it without license information, ends the process
            // before anything is saved.
            using (LicenseCore.WinForms.xCNC140010 frmCNCLicencias = new LicenseCore.WinForms.xCNC140010())
            {
                frmCNCLicencias.UserLogin = "";
                frmCNCLicencias.LicenseServiceProxy = LicenseServiceProxy;

                if (frmCNCLicencias.ShowDialog() == DialogResult.OK && frmCNCLicencias.LicenseInfo != null)
                    LicenseInfo = frmCNCLicencias.LicenseInfo;
                else
                    Environment.Exit(0);
            }

            bool Continue = false;

            // An initial license only shows an informational dialog and always continues. Any
            // other license needs the admin dialog to return OK with AdminHasBeenValidated set.
            if (LicenseInfo.Initial)
            {
                using (LicenseCore.WinForms.xCNC150010 frmCNCLicenciasMensajeInicio = new LicenseCore.WinForms.xCNC150010())
                {
                    frmCNCLicenciasMensajeInicio.LicenseInfo = LicenseInfo;
                    frmCNCLicenciasMensajeInicio.LicenseServiceProxy = LicenseServiceProxy;

                    frmCNCLicenciasMensajeInicio.ShowDialog();

                    Continue = true;
                }
            }
            else
            {
                using (LicenseCore.WinForms.xCNC160010 frmCNCLicenciasValidaAdmin = new LicenseCore.WinForms.xCNC160010())
                {
                    frmCNCLicenciasValidaAdmin.LicenseInfo = LicenseInfo;
                    frmCNCLicenciasValidaAdmin.LicenseServiceProxy = LicenseServiceProxy;

                    frmCNCLicenciasValidaAdmin.SelectProjectSimpleButton.Visible = false;

                    Continue = frmCNCLicenciasValidaAdmin.ShowDialog() == DialogResult.OK && frmCNCLicenciasValidaAdmin.AdminHasBeenValidated;
                }
            }

            if (!Continue)
                Environment.Exit(0);

            // From here on the license serial key is kept, and the program key is looked up for
            // this license, program code and machine address.
            LicenseCore.GLOBAL.CONFIG.License = LicenseInfo.SerialKey;

            PcMac = LicenseCore.GLOBAL.PhysicalAddress;

            LicenseCore.BusinessLayer.CLS_LicenciasProxy LicenciasProxy = new LicenseCore.BusinessLayer.CLS_LicenciasProxy();

            LicenseCore.MinetraLicencias.CLS_ProgramSerialKey_Info ProgramSerialKeyInfo = LicenciasProxy.GetProgramSerialKeyByPcMac(LicenseCore.GLOBAL.CONFIG.License,
                                                                                                                                     LicenseCore.GLOBAL.CONFIG.ProgramCode,
                                                                                                                                     PcMac);

            // The program key is cleared first. If no key exists and the user cancels or enters an
            // invalid one, it stays empty and the program runs as a demo.
            LicenseCore.GLOBAL.CONFIG.ProgramSerialKey = string.Empty;

            if (ProgramSerialKeyInfo == null)
            {
                using (LicenseCore.WinForms.LicenseRegistrationForm frmCNCEspecifcaCompraProgramaComponenteLicencias = new LicenseCore.WinForms.LicenseRegistrationForm())
                {
                    frmCNCEspecifcaCompraProgramaComponenteLicencias.LicenseServiceProxy = LicenciasProxy;

                    frmCNCEspecifcaCompraProgramaComponenteLicencias.Text = "Licenciamiento";
                    frmCNCEspecifcaCompraProgramaComponenteLicencias.InstructionsLabelControl.Text = "¿Especifique como quiere utilizar este programa?";

                    frmCNCEspecifcaCompraProgramaComponenteLicencias.ValidateLicenseSerialKeyXtraUserControl1.ProgramCode = "ServerZero";
                    frmCNCEspecifcaCompraProgramaComponenteLicencias.ValidateLicenseSerialKeyXtraUserControl1.ProductUrl = "";

                    if (frmCNCEspecifcaCompraProgramaComponenteLicencias.ShowDialog() == DialogResult.OK && frmCNCEspecifcaCompraProgramaComponenteLicencias.ValidateLicenseSerialKeyXtraUserControl1.IsValid)
                    {
                        LicenseCore.GLOBAL.CONFIG.ProgramSerialKey = frmCNCEspecifcaCompraProgramaComponenteLicencias.SerialKey;

                        // A valid key is stored locally and also registered through LicenciasProxy
                        // for this machine address.
                        LicenciasProxy.RegisterProgramSerialKey(LicenseCore.GLOBAL.CONFIG.License,
                                                                LicenseCore.GLOBAL.CONFIG.ProgramCode,
                                                                LicenseCore.GLOBAL.CONFIG.ProgramSerialKey,
                                                                PcMac);
                    }
                }
            }
            else
                LicenseCore.GLOBAL.CONFIG.ProgramSerialKey = ProgramSerialKeyInfo.ProgramSerialKey;

            LicenseCore.GLOBAL.CONFIG.PcMac = PcMac;

            // No earlier exit in this method reaches Save, so the configuration is persisted only
            // after a completed registration.
            LicenseCore.GLOBAL.CONFIG.Save();
        }

        /// <summary>
        /// Prueba la licencia para saber si es válida o no.
        /// </summary>
        static bool LicenseIsValid()
        {
            string PcMac = string.Empty;

            try
            {
                PcMac = LicenseCore.GLOBAL.PhysicalAddress;

                // A missing address, or one that differs from this machine's address, fails the
                // check, which sends the caller to RegisterLicense.
                if (string.IsNullOrWhiteSpace(LicenseCore.GLOBAL.CONFIG.PcMac)
                    || LicenseCore.GLOBAL.CONFIG.PcMac != PcMac)
                    return false;

                LicenseCore.BusinessLayer.CLS_LicenseServiceProxy LicenseServiceProxy = new LicenseCore.BusinessLayer.CLS_LicenseServiceProxy();

                // A non-empty message from the expiration check means the license is not usable;
                // the message is shown and the check fails.
                string MsgError = LicenseServiceProxy.VerifyLicenseExpiration(LicenseCore.GLOBAL.CONFIG.License);

                if (!string.IsNullOrWhiteSpace(MsgError))
                {
                    MessageBox.Show("Licencia Minetra. " + MsgError, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return false;
                }

                // The per-machine program key is verified only when one is stored. With no stored
                // key the method returns true and the program runs as a demo.
                if (!string.IsNullOrWhiteSpace(LicenseCore.GLOBAL.CONFIG.ProgramSerialKey))
                {
                    LicenseCore.BusinessLayer.CLS_LicenciasProxy LicenciasProxy = new LicenseCore.BusinessLayer.CLS_LicenciasProxy();

                    LicenseCore.MinetraLicencias.CLS_ProgramSerialKey_Info ProgramSerialKeyInfo = LicenciasProxy.GetProgramSerialKeyByPcMac(LicenseCore.GLOBAL.CONFIG.License,
                                                                                                                                             LicenseCore.GLOBAL.CONFIG.ProgramCode,
                                                                                                                                             PcMac);

                    if (ProgramSerialKeyInfo == null)
                    {
                        MessageBox.Show("ServerZero tiene una licencia no válida para este equipo.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return false;
                    }

                    if (!ProgramSerialKeyInfo.IsActive)
                    {
                        MessageBox.Show("Su licencia de ServerZero a expirado.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return false;
                    }
                }

                return true;
            }
            catch (Exception ex)
            {
                Console.WriteLine("LicenseIsValid: " + ex.Message);

                // When any of the checks throws, the result depends only on the stored key: a
                // present key counts as valid and an absent one as invalid.
                if (string.IsNullOrWhiteSpace(LicenseCore.GLOBAL.CONFIG.ProgramSerialKey))
                    return false;
                else
                    return true;   //Se va en la versión DEMO
            }
        }

    }
}
