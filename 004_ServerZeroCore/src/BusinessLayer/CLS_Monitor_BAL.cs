/*
 * Runs a background loop that, about once a second, brings the socket server port, socket client
 * connection, tray, license state, scheduled tasks and usage statistics into line with the current
 * configuration. Start loads the shared license CONFIG, launches the loop on a long-running task,
 * and watches ServerZero.sys so that a change reloads the license and forces a fresh remote check.
 * Each pass starts a check on its own task only when that check's busy flag shows its previous run
 * has finished; each check clears its flag in finally. Scheduled tasks run only while
 * LicenseIsValid, which CheckingLicense sets from LicenseValidation. Stop cancels the shared token
 * source, which ends the loop and is passed to each task the loop starts.
 */
using LORVAVEX.EVRERA.BusinessLayer;
using ServerZeroCore.EntityObjects;
using ServerZeroCore.Global;
using System;
using System.Diagnostics;
using System.IO;
using System.Threading;
using System.Threading.Tasks;
using static LicenseCore.GLOBAL;
using LicenseCore.BusinessLayer;
using MinetraLicencias = LicenseCore.MinetraLicencias;

namespace ServerZeroCore.BusinessLayer
{
	public class CLS_Monitor_BAL
	{
		#region Fields

		/// <summary>
		/// Cancelled by Stop; the loop polls it, and each task it starts receives its token.
		/// </summary>
		private CancellationTokenSource MonitoringTokenSource;
		/// <summary>
		/// One instance shared by CheckTasks and by every PerformTask run it launches, so they all
		/// work on the same execution records.
		/// </summary>
		private CLS_Execution_BAL ExecutionBal = new CLS_Execution_BAL();
		/// <summary>
		/// Busy flags: Monitoring sets one before starting a check and that check clears it in
		/// finally, so at most one run of each check is active at a time.
		/// </summary>
		private bool bCheckingClient = false;
		private bool bCheckingServer = false;
		private bool bCheckingTray = false;
		private bool bCheckingLicense = false;
		private bool bCheckingTasks = false;
		private bool bCheckingStatistics = false;
		/// <summary>
		/// Read by Monitoring to gate scheduled tasks; it starts false, so no task runs before a
		/// license check has succeeded.
		/// </summary>
		private bool LicenseIsValid = false;
		/// <summary>
		/// Time of the last remote check in LicenseValidation. MinValue makes CheckingLicense
		/// validate and makes the 12-hour test pass; the file watcher resets it to MinValue.
		/// </summary>
		private DateTime LastLicenseVerification = DateTime.MinValue;
		/// <summary>
		/// Holds the last tray error logged, so an identical repeat is not logged again.
		/// </summary>
		private string LastTrayErrorMessage = null;
		/// <summary>
		/// Set on the first CheckStatistics run, so the last verification date is fetched from the
		/// service only once.
		/// </summary>
		private bool LastLinceseVerificationLoaded = false;
		private DateTime LastVerifyDate = DateTime.MinValue;
		// Kept in a field so it lives as long as the monitor.
		private FileSystemWatcher watcher;

		#endregion

		#region Properties

		/// <summary>
		/// When null, CheckingLicense marks the license invalid without calling LicenseValidation.
		/// </summary>
		public CLS_Install_Info InstallInfo { get; set; }

		#endregion

		#region Public Methods

		public void Start()
		{
			// Loaded before the loop starts so the first checks already see CONFIG.
			LoadLicense();

			// A token source left from an earlier Start is disposed and replaced, so the new loop
			// gets an uncancelled token.
			if (MonitoringTokenSource != null)
				MonitoringTokenSource.Dispose();

			MonitoringTokenSource = new CancellationTokenSource();
			// LongRunning asks the default scheduler for a dedicated thread, since this loop
			// blocks on Thread.Sleep for its whole life.
			Task.Factory.StartNew(() => Monitoring(), MonitoringTokenSource.Token, TaskCreationOptions.LongRunning, TaskScheduler.Default);

			// monitor para detectar cambios en la licencia
			watcher = new FileSystemWatcher
			{
				Path = AppDomain.CurrentDomain.BaseDirectory,
				Filter = "ServerZero.sys",
				NotifyFilter = NotifyFilters.LastWrite | NotifyFilters.CreationTime
			};
			// Only Changed is handled; with LastWrite in the filter, each write to ServerZero.sys
			// reloads the license.
			watcher.Changed += LicenseWatcher_Changed;
			watcher.EnableRaisingEvents = true;
		}
		/// <summary>
		/// Does nothing if Start was never called.
		/// </summary>
		public void Stop()
		{
			if (MonitoringTokenSource != null)
			{
				// Not disposed here: the loop still reads it to see the cancellation and end.
				MonitoringTokenSource.Cancel();
				Funciones.Log("Monitorear tareas detenido", EventLogEntryType.Information);
			}
		}

		#endregion

		#region Private Methods

		/// <summary>
		/// Each pass builds a new CLS_Configuration_BAL and hands it to the checks started in that
		/// pass. A check still running from an earlier pass makes that check skip this pass rather
		/// than queue. The loop never waits for the checks; it only paces itself.
		/// </summary>
		private void Monitoring()
		{
			while (!MonitoringTokenSource.IsCancellationRequested)
			{
				DateTime dtStart = DateTime.Now;
				try
				{
					CLS_Configuration_BAL ConfigurationBal = new CLS_Configuration_BAL();

					if (!bCheckingServer)
					{
						bCheckingServer = true;
						Task.Factory.StartNew(new Action(() => CheckServer(ConfigurationBal)), MonitoringTokenSource.Token);
					}

					if (!bCheckingClient)
					{
						bCheckingClient = true;
						Task.Factory.StartNew(new Action(() => CheckClient(ConfigurationBal)), MonitoringTokenSource.Token);
					}

					if (!bCheckingTray)
					{
						bCheckingTray = true;
						Task.Factory.StartNew(new Action(() => CheckTray(ConfigurationBal)), MonitoringTokenSource.Token);
					}

					if (!bCheckingLicense)
					{
						bCheckingLicense = true;
						Task.Factory.StartNew(new Action(() => CheckingLicense()), MonitoringTokenSource.Token);
					}

					// Uses LicenseIsValid as left by an earlier CheckingLicense run, because the
					// license check started above runs concurrently.
					if (LicenseIsValid && !bCheckingTasks)
					{
						bCheckingTasks = true;
						Task.Factory.StartNew(new Action(() => CheckTasks(ConfigurationBal)), MonitoringTokenSource.Token);
					}

					if (!bCheckingStatistics)
					{
						bCheckingStatistics = true;
						Task.Factory.StartNew(new Action(() => CheckStatistics()), MonitoringTokenSource.Token);
					}
				}
				catch (Exception ex)
				{
					Funciones.Log(string.Format("Monitoring: {0}", ex.Message), EventLogEntryType.Error);
				}
				finally
				{
					// In finally, so pacing also applies after an exception and the loop cannot
					// spin.
					TryToWaitASecond(dtStart);
				}
			}
		}
		/// <summary>
		/// The port falls back to 3578 when the configuration is missing or unreadable, or when
		/// ServicePort lies outside 0 to 65535. The server restarts only when the resulting port
		/// differs from the current one.
		/// </summary>
		private void CheckServer(CLS_Configuration_BAL ConfigurationBal)
		{
			try
			{
				int servicePort = 3578;
				try
				{
					if (ConfigurationBal != null && ConfigurationBal.Configuration != null)
					{
						// Gives the socket server this pass's configuration before the port is
						// read.
						GeneralProperties.SocketServer.ConfigurationBal = ConfigurationBal;
						CLS_GeneralConfig_Info entityGeneralConfig = ConfigurationBal.GetEntityGeneralConfig();
						if (entityGeneralConfig != null && entityGeneralConfig.ServicePort >= 0 && entityGeneralConfig.ServicePort <= 65535)
							servicePort = entityGeneralConfig.ServicePort;
					}
				}
				catch (Exception ex)
				{
					Funciones.Log(string.Format("CheckServer.LoadingServerPort: {0}", ex.Message), EventLogEntryType.Error);
				}

				//verificar servidor
				if (GeneralProperties.SocketServer.Port != servicePort)
				{
					// The new port is assigned before Stop and Start so the restarted server
					// listens on it.
					GeneralProperties.SocketServer.Port = servicePort;
					GeneralProperties.SocketServer.Stop();
					GeneralProperties.SocketServer.Start();
				}
			}
			catch (Exception ex)
			{
				Funciones.Log(string.Format("CheckServer: {0}", ex.Message), EventLogEntryType.Error);
			}
			finally
			{
				bCheckingServer = false;
			}
		}
		/// <summary>
		/// Reconnects only when the host name (trimmed, case-insensitive), the port or the alias
		/// (trimmed, case-sensitive) differs from the configuration; otherwise the connection is
		/// left alone.
		/// </summary>
		private void CheckClient(CLS_Configuration_BAL ConfigurationBal)
		{
			try
			{
				if (ConfigurationBal == null || ConfigurationBal.Configuration == null)
					return;

				CLS_GeneralConfig_Info info = ConfigurationBal.GetEntityGeneralConfig();
				if (info != null && info.IsMonitorable)
				{
					// Null or blank values become empty strings so the Trim and ToUpper calls
					// below never see null.
					if (string.IsNullOrWhiteSpace(info.ClientHostName))
						info.ClientHostName = string.Empty;
					if (string.IsNullOrWhiteSpace(info.ClientAlias))
						info.ClientAlias = string.Empty;

					if (string.IsNullOrWhiteSpace(GeneralProperties.SocketClient.HostName))
						GeneralProperties.SocketClient.HostName = string.Empty;
					if (string.IsNullOrWhiteSpace(GeneralProperties.SocketClient.Alias))
						GeneralProperties.SocketClient.Alias = string.Empty;

					if (GeneralProperties.SocketClient.HostName.Trim().ToUpper() != info.ClientHostName.Trim().ToUpper()
						|| GeneralProperties.SocketClient.Port != info.ClientPort
						|| GeneralProperties.SocketClient.Alias.Trim() != info.ClientAlias.Trim())
					{
						GeneralProperties.SocketClient.Disconnect();
						GeneralProperties.SocketClient.HostName = info.ClientHostName.Trim();
						GeneralProperties.SocketClient.Port = info.ClientPort;
						GeneralProperties.SocketClient.Alias = info.ClientAlias.Trim();
						GeneralProperties.SocketClient.Connect();
					}
				}
				else
				{
					if (GeneralProperties.SocketClient.IsConnected)
						GeneralProperties.SocketClient.Disconnect();
					// -1 marks the client as off; once monitoring is enabled again, any configured
					// port other than -1 differs and the branch above reconnects.
					GeneralProperties.SocketClient.Port = -1;
				}
			}
			catch (Exception ex)
			{
				Funciones.Log(string.Format("CheckClient: {0}", ex.Message), EventLogEntryType.Error);
			}
			finally
			{
				bCheckingClient = false;
			}
		}
		/// <summary>
		/// The sleeps keep the busy flag set, so VerifyTray runs at most about once a second while
		/// it succeeds and once a minute after an error.
		/// </summary>
		private void CheckTray(CLS_Configuration_BAL ConfigurationBal)
		{
			try
			{
				CLS_Tray_BAL.VerifyTray(ConfigurationBal);
				Thread.Sleep(1000);
			}
			catch (Exception ex)
			{
				if (LastTrayErrorMessage == null || false == LastTrayErrorMessage.Equals(ex.Message))
				{
					LastTrayErrorMessage = ex.Message;
					Funciones.Log(string.Format("VerifyTray: {0}", ex.Message), EventLogEntryType.Error);
				}
				Thread.Sleep(60000);
			}
			finally
			{
				bCheckingTray = false;
			}
		}
		private void CheckTasks(CLS_Configuration_BAL ConfigurationBal)
		{
			try
			{
				// Runs before the loop over the same ScheduledTask table that the loop then walks.
				ExecutionBal.RemoveOld(ConfigurationBal.Configuration.ScheduledTask);
				foreach (DS_Configuration.ScheduledTaskRow row in ConfigurationBal.Configuration.ScheduledTask)
				{
					try
					{
						// With no listening server every row is skipped, so no task runs until
						// CheckServer has the server up.
						if (GeneralProperties.SocketServer == null
							|| GeneralProperties.SocketServer.Server == null
							|| !GeneralProperties.SocketServer.Server.Listening)
						{
							continue;
						}

						if (!row.Enabled) continue;

						CLS_ScheduledTask_Info ScheduledTaskInfo = ConfigurationBal.GetEntityScheduledTask(row);
						CLS_Execution_Info ExecutionInfo = ExecutionBal.IsTimeToExecuteTask(ScheduledTaskInfo);
						if (ExecutionInfo == null || !ExecutionInfo.IsTimeToExecute) continue;

						// The execution record is marked and saved before the task is launched;
						// the check does not wait for PerformTask, so bCheckingTasks clears once
						// all launches are done.
						ExecutionInfo.LastExecution = DateTime.Now;
                        ExecutionInfo.Executing = true;
                        ExecutionBal.SaveFile(ExecutionInfo);

                        CLS_PerformTask_BAL performTaskBAL = new CLS_PerformTask_BAL
						{
							ConfigurationBal = ConfigurationBal,
							ExecutionBal = ExecutionBal
						};
						CLS_Task_Info TaskInfo = ConfigurationBal.GetEntityTask(row.TaskKey);
						Console.WriteLine("EJECUTANDO TAREA (" + TaskInfo.TaskDescription + ")============================================================================================");
						//ejecutar tarea
						Task<CLS_Bitacora_Info>.Factory.StartNew(() =>
						{
							return performTaskBAL.PerformTask(TaskInfo, ScheduledTaskInfo, ExecutionInfo, Enumeradores.eModoEjecucion.PROGRAMADO, null);
						}, MonitoringTokenSource.Token, TaskCreationOptions.LongRunning, TaskScheduler.Default);
					}
					catch (Exception ex)
					{
						// An error on one row is logged with its Key, and the loop goes on with
						// the next row.
						Funciones.Log("CheckTask(" + row.Key + "): " + ex.Message, EventLogEntryType.Error);
					}
				}
			}
			catch (Exception ex)
			{
				Funciones.Log("CheckTasks: " + ex.Message, EventLogEntryType.Error);
			}
			finally
			{
				bCheckingTasks = false;
			}
		}
		/// <summary>
		/// Sends at most once per clock hour. For example, last 10:59 and now 11:00 sends, while
		/// last 11:00 and now 11:59 does not. LastVerifyDate is updated before SendStatistics, so a
		/// failed send waits for the next hour; all errors are swallowed.
		/// </summary>
		private void CheckStatistics()
		{
			try
			{
				CLS_Estadisticas_BAL objEstadisticas = new CLS_Estadisticas_BAL();

				// obtiene la fecha de la última verificación si no la ha obtenido
				if (!LastLinceseVerificationLoaded)
				{
					LastLinceseVerificationLoaded = true;
					LastVerifyDate = objEstadisticas.GetLastProductVerification();
				}

				DateTime now = DateTime.Now;

				// envía estadísticas si es un nuevo día o nueva hora con respecto a la última verificación
				if ((now.Date > LastVerifyDate.Date) || (now.Date == LastVerifyDate.Date && now.Hour > LastVerifyDate.Hour))
				{
					LastVerifyDate = now;
					objEstadisticas.SendStatistics(now);
				}
			}
			catch { }
			finally
			{
				bCheckingStatistics = false;
			}
		}
		/// <summary>
		/// Validates when InstallInfo's last verification is 10 seconds or more from now in either
		/// direction, or after LastLicenseVerification is reset. It then sends the GUI a
		/// LICENSE_STATUS message with any error text and the serialised InstallInfo.
		/// </summary>
		private void CheckingLicense()
		{
			try
			{
				if (InstallInfo == null)
				{
					LicenseIsValid = false;
				}
				else if (Math.Abs((DateTime.Now - InstallInfo.LastVerificationDate).TotalSeconds) >= 10 || LastLicenseVerification == DateTime.MinValue)
				{
					string strError = "";
					try
					{
						// solo verificar la licencia si existe el archivo ServerZero.sys
						if (!File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ServerZero.sys")))
						{
							LicenseIsValid = false;
							// Returning here skips the GUI status message below; finally still
							// clears the busy flag.
							return;
						}

						// LicenseValidation reports failure only by throwing, so reaching the next
						// line means the license is valid.
						LicenseValidation();
						LicenseIsValid = true;
					}
					catch (Exception ex)
					{
						LicenseIsValid = false;
						strError = ex.Message;
					}

					try
					{
						if (GeneralProperties.SocketServer != null)
						{
							CLS_ServerZeroClient.Response objRespuesta = new CLS_ServerZeroClient.Response
							{
								Id = "LICENSE_STATUS",
								Description = strError,
								Data = CLS_Json.SerializeObject(InstallInfo)
							};
							GeneralProperties.SocketServer.SendResponseToGUI(objRespuesta);
						}
					}
					catch (Exception ex)
					{
						Console.WriteLine("CheckingLicense.SendLicenseStatus: " + ex.Message);
					}
				}
			}
			catch (Exception ex)
			{
				Funciones.Log(string.Format("CheckingLicense: {0}", ex.Message), EventLogEntryType.Error);
			}
			finally
			{
				bCheckingLicense = false;
			}
		}
		/// <summary>
		/// Throws on any failure, keeping only the message. Remote checks run at most every 12
		/// hours; between them only the date and demo checks run. Finally stamps
		/// LastVerificationDate and saves it through CLS_WinRegistry_BAL, including when validation
		/// fails.
		/// </summary>
		private void LicenseValidation()
		{
			try
			{
				if (InstallInfo == null)
					throw new Exception("No se pudo verificar el licenciamiento.");

				if (CONFIG == null || string.IsNullOrWhiteSpace(CONFIG.License))
				{
					CONFIG = new LicenseCore.EntityObjects.CLS_LicenseConfig_Info("ServerZero");
					CONFIG.Load();
					CONFIG.ProgramCode = "ServerZero";
				}

				if (string.IsNullOrWhiteSpace(CONFIG.License))
					throw new Exception("No se pudo verificar el licenciamiento. No se encontró la licencia de Minetra.");

				// si la licencia no tiene la dirección mac, indicarlo y desvincular la licencia de producto
				if (string.IsNullOrWhiteSpace(CONFIG.PcMac))
				{
					// A license without a MAC loses its serial key, so the remote branch below
					// marks the product unregistered; this machine's PhysicalAddress is stored.
					CONFIG.ProgramSerialKey = string.Empty;
					CONFIG.PcMac = PhysicalAddress;
				}

				if (Math.Abs((DateTime.Now - LastLicenseVerification).TotalHours) >= 12)
				{
					// Stamped before the remote calls, so a failing call is not retried for 12
					// hours unless the file watcher resets it.
					LastLicenseVerification = DateTime.Now;

					bool bNoContinuar = false;
					try
					{
						// verificar licencia de minetra
						string strError = new CLS_LicenseServiceProxy().VerifyLicenseExpiration(CONFIG.License);
						if (!string.IsNullOrWhiteSpace(strError))
							throw new Exception("Licencia de Minetra: " + strError);

						if (string.IsNullOrWhiteSpace(CONFIG.ProgramSerialKey))
						{
							InstallInfo.Registered = false;
						}
						else
						{
							CLS_LicenciasProxy objLic = new CLS_LicenciasProxy();
							MinetraLicencias.CLS_ProgramSerialKey_Info ProgramSerialKeyInfo = objLic.GetProgramSerialKey(CONFIG.License, CONFIG.ProgramCode, CONFIG.ProgramSerialKey);
							MinetraLicencias.CLS_ProgramSerialKey_Info ProgramSerialKeyInfo2 = objLic.GetProgramSerialKeyByPcMac(CONFIG.License, CONFIG.ProgramCode, CONFIG.PcMac);
							// Registered requires both lookups, by serial key and by MAC, to
							// return a record. An inactive key then stops validation.
							if (ProgramSerialKeyInfo != null && ProgramSerialKeyInfo2 != null)
							{
								InstallInfo.Registered = true;
								if (!ProgramSerialKeyInfo.IsActive)
								{
									bNoContinuar = true;
									throw new Exception("Su licencia de ServerZero a expirado.");
								}
							}
							else
							{
								InstallInfo.Registered = false;
								bNoContinuar = true;
								throw new Exception("ServerZero no está registrado.");
							}
						}
					}
					catch (Exception ex)
					{
						Console.WriteLine("LicenseValidation: " + ex.Message);
						// bNoContinuar marks definite answers (unregistered or expired), and only
						// those are rethrown. Other failures, such as an unreachable service, fall
						// back to a local decision: registered when a serial key exists and the
						// stored MAC equals this machine's.
						if (bNoContinuar)
							throw ex;

                        bool bIsRegistered = false;
                        if (!string.IsNullOrWhiteSpace(CONFIG.ProgramSerialKey) && CONFIG.PcMac == PhysicalAddress)
                            bIsRegistered = true;

                        if (bIsRegistered)
							InstallInfo.Registered = true;
						else
							InstallInfo.Registered = false;
					}
				}

				// Compares the value saved by the previous run's finally. A date in the future or
				// before installation fails.
				if (InstallInfo.LastVerificationDate > DateTime.Now
					|| InstallInfo.LastVerificationDate < InstallInfo.InstallationDate)
				{
					throw new Exception("No se pudo verificar el licenciamiento. Se encontraron inconsistencias al verificar fechas.");
				}

				// An unregistered install passes only while DemoIsAvailable is true.
				if (!InstallInfo.Registered && !InstallInfo.DemoIsAvailable)
				{
					throw new Exception("Demo expirada.");
				}
			}
			catch (Exception ex)
			{
				throw new Exception(ex.Message);
			}
			finally
			{
				// guarda la última fecha de verificación (también antes de que falle)
				InstallInfo.LastVerificationDate = DateTime.Now;
				CLS_WinRegistry_BAL.SaveDemoInfo(InstallInfo);
			}
		}

		/// <summary>
		/// Sleeps for the rest of a one-second period and never less than 1 ms. A pass started 300
		/// ms ago sleeps 700 ms; one that took 1500 ms sleeps 1 ms.
		/// </summary>
		private int TryToWaitASecond(DateTime startTime)
		{
			int timeleft = (int)Math.Max(1, 1000 - Math.Round((DateTime.Now - startTime).TotalMilliseconds));
			Thread.Sleep(timeleft);
			return timeleft;
		}
		/// <summary>
		/// Makes up to three attempts, sleeping TimeSleep after each failure and logging only the
		/// last one. With VerifyFile true, a missing ServerZero.sys ends without loading and leaves
		/// CONFIG as it was.
		/// </summary>
		private void LoadLicense(int TimeSleep, bool VerifyFile)
		{
			int iTry = 3;
			while (iTry > 0)
			{
				try
				{
					if (!VerifyFile || File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ServerZero.sys")))
					{
						CONFIG = new LicenseCore.EntityObjects.CLS_LicenseConfig_Info("ServerZero");
						CONFIG.Load();
						CONFIG.ProgramCode = "ServerZero";
					}
					break;
				}
				catch (Exception ex)
				{
					if (--iTry <= 0)
					{
						Funciones.Log("LoadLicense: " + ex.Message, EventLogEntryType.Error);
					}
					else
					{
						Thread.Sleep(TimeSleep);
					}
				}
			}
		}
		private void LoadLicense()
		{
			// Startup settings: 5 seconds between retries, and the license file must exist.
			LoadLicense(5000, true);
		}

		/// <summary>
		/// Runs on a watcher thread, concurrently with the loop. Resetting LastLicenseVerification
		/// makes the next CheckingLicense validate and makes LicenseValidation contact the service
		/// at once.
		/// </summary>
		private void LicenseWatcher_Changed(object sender, FileSystemEventArgs e)
		{
			try
			{
				LoadLicense(3000, false);
				LastLicenseVerification = DateTime.MinValue;
			}
			catch (Exception ex)
			{
				Funciones.Log("LicenseWatcher_Changed: " + ex.Message, EventLogEntryType.Error);
			}
		}

		#endregion
	}
}
