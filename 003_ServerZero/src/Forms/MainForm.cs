/*
 * Runs the main window: it connects a client to a service on the local machine, keeps a grid of
 * scheduled tasks refreshed about once a second from the shared configuration, and opens the
 * dialogs that create, edit, enable, disable and remove those tasks. Client events can arrive off
 * the UI thread and are marshalled back before they touch any control. Responses fill the grid's
 * Message column, the connected-apps table and the window title. Every ribbon handler except the
 * registration one is guarded by the shared bEnableEvents flag, which each handler clears on entry
 * and restores in finally. MainForm_Load creates the client and dtScheduledTasks before it starts
 * the timer, because every tick reads both.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Threading.Tasks;
using System.Windows.Forms;

using DevExpress.XtraBars;
using System.IO;

using ServerZero.Global;
using ServerZeroCore.BusinessLayer;
using ServerZeroCore.BusinessLayer.Common;


namespace ServerZero.Forms
{
    public partial class MainForm : BaseForms.xDefaulForm
    {
		/// <summary>
		/// Connection to the local service, created in MainForm_Load; it is handed to the schedule
		/// and connected-apps dialogs and to the monitoring-status calls.
		/// </summary>
		LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient Client;
		/// <summary>
		/// Single configuration object shared by this form and every dialog it opens; its
		/// ScheduledTask table is the source the timer mirrors into the grid.
		/// </summary>
		CLS_Configuration_BAL ConfigurationBal;
		/// <summary>
		/// Grid data source; its column names must match the FieldName of each grid column in the
		/// designer, or the column shows nothing.
		/// </summary>
		DataTable dtScheduledTasks;
		/// <summary>
		/// Fallback service port, used only when GetEntityGeneralConfig returns null; it is
		/// replaced on load and again when the general configuration changes.
		/// </summary>
		int Port = 3578;
		/// <summary>
		/// Last connection state reported by the client; the timer computes execution details only
		/// while this is true.
		/// </summary>
		bool ConnectedWithService;
		/// <summary>
		/// Last list deserialized from a CONNECTED_CLIENTS response.
		/// </summary>
		List<ServerZeroCore.EntityObjects.CLS_Client_Info> ClientsList;
		/// <summary>
		/// Connected applications keyed by EndPoint, kept in sync with each CONNECTED_CLIENTS
		/// response and shown by ConnectedAppsForm.
		/// </summary>
		DataTable ConnectedApps;

		/// <summary>
		/// Constructor
		/// </summary>
		public MainForm()
        {
            // A failure here closes the form after the message, so the form never opens
            // half-built.
            try
            {
                InitializeComponent();
                FormNamebarStaticItem.Caption = this.Name;
                ConfigurationBal = new CLS_Configuration_BAL();
                // Adding or changing a scheduled task re-sends the monitoring status of its task
                // (see the handlers below).
                ConfigurationBal.Configuration.ScheduledTask.ScheduledTaskRowChanged += new ServerZeroCore.DS_Configuration.ScheduledTaskRowChangeEventHandler(ScheduledTask_ScheduledTaskRowChanged);
                ConfigurationBal.Configuration.ScheduledTask.ScheduledTaskRowDeleting += new ServerZeroCore.DS_Configuration.ScheduledTaskRowChangeEventHandler(ScheduledTask_ScheduledTaskRowDeleting);
                // The registration button is hidden in the designer and shown only when no serial
                // key is stored.
                if (LicenseCore.GLOBAL.CONFIG == null || string.IsNullOrWhiteSpace(LicenseCore.GLOBAL.CONFIG.ProgramSerialKey))
                {
                    RegisterbarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("MainForm: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                this.Close();
            }
        }

		/// <summary>
		/// Se ejecuta al cargar el formulario
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void MainForm_Load(object sender, EventArgs e)
        {
            try
            {
                LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.Client_Info info = new LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.Client_Info()
                {
                    Id = "f4511e68-5489-47c4-ba17-c520719d3150",
                    Module = "ServerZero",
                    Name = "ServerZeroGUI",
                    Description = "Sistema disparador de tareas y monitoreo",
                    Monitorable = false
                };
                Client = new LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient(info);
                Client.OnServerZeroConnection += new LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.ServerConnectionHandler(Client_OnServerZeroConnection);
                Client.OnResquest += new LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.ServerZeroRequestHandler(Client_OnResquest);
                Client.OnResponse += new LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.ServerZeroResponseHandler(Client_OnResponse);
				ServerZeroCore.EntityObjects.CLS_GeneralConfig_Info generalConfigInfo = ConfigurationBal.GetEntityGeneralConfig();
				if (generalConfigInfo!=null)
				{
					Port = generalConfigInfo.ServicePort;
				}
                // Only the local machine is contacted; the port comes from the general
                // configuration when it exists, otherwise 3578.
                Client.Connect("127.0.0.1", Port, 1000);

				// Column names and types must agree with the designer's FieldName values; Enabled
				// is a bool because the check-edit column and RowStyle read it as one.
				dtScheduledTasks = new DataTable();
                dtScheduledTasks.Columns.Add("Key", typeof(string));
                dtScheduledTasks.Columns.Add("TaskType", typeof(int));
                dtScheduledTasks.Columns.Add("TaskDescription", typeof(string));
                dtScheduledTasks.Columns.Add("Periodicity", typeof(string));
                dtScheduledTasks.Columns.Add("Enabled", typeof(bool));
                dtScheduledTasks.Columns.Add("LastExecDate", typeof(string));
                dtScheduledTasks.Columns.Add("NextExecDate", typeof(string));
                dtScheduledTasks.Columns.Add("Retries", typeof(string));
				dtScheduledTasks.Columns.Add("Ocurrences", typeof(string));
                dtScheduledTasks.Columns.Add("Message", typeof(string));

				ScheduledTasksgridControl.DataSource = dtScheduledTasks;
				// Replaces the plain text editor with one built from the task types, so the
				// integer TaskType renders through that editor.
				TaskTypegridColumn.ColumnEdit = Funciones.GetTaskTypesrepositoryItemImageComboBox();

				InitializeConnectedApps();
				// A 100 ms first interval makes the grid fill almost at once; the first tick
				// raises it to 1000 ms.
				MonitorTimer.Interval = 100;
                MonitorTimer.Start();
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("MainForm_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Indica si hubo una conexión satisfactoria o no con el servidor.
        /// </summary>
        /// <param name="e"></param>
        private void Client_OnServerZeroConnection(LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.ConnectionStatus e)
        {
			// The client raises its events on the socket's thread; the window changes on its own thread.
			if (InvokeRequired)
			{
				if (!IsDisposed) BeginInvoke(new Action(() => Client_OnServerZeroConnection(e)));
				return;
			}
			// Read by MonitorTimer_Tick: while false, no execution details are computed and those
			// cells stay blank.
			ConnectedWithService = e.IsConnected;
			if (e.IsConnected)
            {
				// The icon and tooltip are rebuilt only when the state really changes; image 1 is
				// the connected icon and 0 the disconnected one in SmallimageCollection.
				if (ServiceConnectionbarButtonItem.ImageIndex!=1)
                {
					ServiceConnectionbarButtonItem.ImageIndex = 1;
					DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
					superToolTip1.Items.AddTitle("ServerZero Service");
					superToolTip1.Items.Add("Conectado con el servicio.");
					superToolTip1.Items.AddSeparator();
					superToolTip1.Items.AddTitle("RalleNia");
					ServiceConnectionbarButtonItem.SuperTip = superToolTip1;
				}
			}
            else
            {
				if (ServiceConnectionbarButtonItem.ImageIndex!=0)
                {
					ServiceConnectionbarButtonItem.ImageIndex = 0;
					DevExpress.Utils.SuperToolTip superToolTip1 = new DevExpress.Utils.SuperToolTip();
					superToolTip1.Items.AddTitle("ServerZero Service");
					superToolTip1.Items.Add("Sin conexión con el servicio.");
					superToolTip1.Items.AddSeparator();
					superToolTip1.Items.AddTitle("RalleNia");
					ServiceConnectionbarButtonItem.SuperTip = superToolTip1;
				}
			}
		}

		private void Client_OnResquest(LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient sender, LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.Request e)
		{

		}

		private void Client_OnResponse(LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient sender, LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.Response e)
		{
			if (InvokeRequired)
			{
				if (!IsDisposed) BeginInvoke(new Action(() => Client_OnResponse(sender, e)));
				return;
			}
			try
			{
				// Ids without a case are ignored; each helper rethrows with its own name prefixed,
				// and the catch below only writes that text to the console.
				switch (e.Id)
				{
					case "CONNECTED_CLIENTS":
						GetConnectedClients(e.Data);
						break;
					case "CLIENT_RESPONSE":
						GetClientResponse(e);
						break;
					case "LICENSE_STATUS":
						GetLicenseStatus(e);
						break;
				}
			}
			catch (Exception ex)
			{
				Console.WriteLine(ex.Message);
			}
		}

		/// <summary>
		/// Se ejecuta periódicamente para monitorear los status de las tareas programadas.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void MonitorTimer_Tick(object sender, EventArgs e)
        {
            // The timer is stopped for the whole tick and restarted in finally, so a slow tick
            // never overlaps the next one and the next tick waits a full interval after this one
            // ends.
            MonitorTimer.Stop();
            if (MonitorTimer.Interval<1000)
            {
                MonitorTimer.Interval = 1000;
            }

            try
            {
                // Rows are collected first and removed afterwards, since removing from Rows while
                // enumerating it would break the foreach.
                List<DataRow> delrows = new List<DataRow>();
                foreach (DataRow row in dtScheduledTasks.Rows)
                {
                    if (ConfigurationBal.GetEntityScheduledTask(row["Key"].ToString()) == null)
                    {
                        delrows.Add(row);
                    }
                }
                foreach (DataRow row in delrows)
                {
                    dtScheduledTasks.Rows.Remove(row);
                }

                // Each configured task is upserted into the grid by Key; a failure on one row is
                // logged and the loop goes on with the next.
                foreach (ServerZeroCore.DS_Configuration.ScheduledTaskRow row in ConfigurationBal.Configuration.ScheduledTask)
                {
                    try
                    {
                        ServerZeroCore.EntityObjects.CLS_ScheduledTask_Info scheduledTaskInfo = ConfigurationBal.GetEntityScheduledTask(row.Key);                        
                        ServerZeroCore.EntityObjects.CLS_Task_Info taskInfo = ConfigurationBal.GetEntityTask(row.TaskKey);

                        // Scheduled tasks whose task definition is missing are skipped and never
                        // appear in the grid.
                        if (taskInfo==null)
                        {
                            continue;
                        }
                        DataRow[] rows = dtScheduledTasks.Select($"Key='{row.Key}'");
                        bool isnew = rows.Length == 0;
                        DataRow dtrow = isnew ? dtScheduledTasks.NewRow() : rows[0];
                        dtrow.BeginEdit();

                        // The execution cells are blanked each tick, so they stay empty whenever
                        // the service is disconnected, the task is disabled or no execution info
                        // comes back.
                        dtrow["LastExecDate"] = string.Empty;
                        dtrow["NextExecDate"] = string.Empty;
						dtrow["Ocurrences"] = string.Empty;
						dtrow["Retries"] = string.Empty;
						string periodicity = string.Empty;
                        bool isreccurent = false;
						ServerZeroCore.EntityObjects.CLS_Execution_Info executionInfo = null;
						// Execution details are only computed for enabled tasks while connected.
						bool isOkToExecute = ConnectedWithService && scheduledTaskInfo.Enabled;

						ServerZeroCore.BusinessLayer.CLS_Execution_BAL executionBal = new ServerZeroCore.BusinessLayer.CLS_Execution_BAL();
						// Only specific-date, daily and monitoring periodicities get execution
						// info; weekly and monthly tasks only get a label and the recurrent flag,
						// so their execution cells stay blank.
						switch (row.Periodicity)
						{
							case (int)ServerZeroCore.Global.Enumeradores.ePeriodicidad.SinDefinir:
								periodicity = "Sin definir";
								break;
							case (int)ServerZeroCore.Global.Enumeradores.ePeriodicidad.FechaEspecifica:
								periodicity = "Fecha específica";
								if (isOkToExecute)
                                {
									executionInfo = executionBal.IsTimeToExecuteDateTask(scheduledTaskInfo);
                                }
								break;
							case (int)ServerZeroCore.Global.Enumeradores.ePeriodicidad.Diario:
								periodicity = "Diario";
								if (isOkToExecute)
                                {
									executionInfo = executionBal.IsTimeToExecuteDailyTask(scheduledTaskInfo, false);
								}
								isreccurent = true;
								break;
							case (int)ServerZeroCore.Global.Enumeradores.ePeriodicidad.Semanal:
								periodicity = "Semanal";
								isreccurent = true;
								break;
							case (int)ServerZeroCore.Global.Enumeradores.ePeriodicidad.Mensual:
								periodicity = "Mensual";
								isreccurent = true;
								break;
							case (int)ServerZeroCore.Global.Enumeradores.ePeriodicidad.Monitoreo:
								periodicity = "Monitoreo";
								if (isOkToExecute)
                                {
									executionInfo = executionBal.IsTimeToExecuteMonitoringTask(scheduledTaskInfo, false);
								}
								break;
						}

                        if (isOkToExecute && executionInfo != null)
                        {
                            if (executionInfo.HasLastExecution)
                            {
                                dtrow["LastExecDate"] = executionInfo.LastExecution;
                            }
                            else
                            {
                                dtrow["LastExecDate"] = string.Empty;
                            }
                            // Recurrent tasks with a limit show done/limit, e.g. 3 of 10 runs
                            // gives "3/10"; everything else gets "N/A".
                            if (isreccurent && scheduledTaskInfo.Ocurrences > 0)
                            {
                                dtrow["Ocurrences"] = $"{executionInfo.Ocurrences}/{scheduledTaskInfo.Ocurrences}";
                            }
                            else
                            {
                                dtrow["Ocurrences"] = "N/A";
                            }
                            // Maps the running attempt count into one retry cycle: with Retries 3
                            // and CurrentAttempt 5, (5 - 1) % 3 + 1 = 2, shown as "2/3"; attempts
                            // 3, 6 and 9 all show "3/3".
                            long tries = scheduledTaskInfo.Retries == 0 ? 0 : (executionInfo.CurrentAttempt - 1) % scheduledTaskInfo.Retries + 1;
                            if (scheduledTaskInfo.Retries > 0 && executionInfo.CurrentAttempt > 0)
                            {                                
                                dtrow["Retries"] = $"{Math.Max(0, tries)}/{scheduledTaskInfo.Retries}";
                            }
                            else
                            {
                                // The column is string-typed, so this is stored as "0".
                                dtrow["Retries"] = 0;
                            }
                            // Once a limited recurrent task has run its allotted occurrences, no
                            // countdown is shown.
                            if (isreccurent && scheduledTaskInfo.Ocurrences>0 && executionInfo.Ocurrences>=scheduledTaskInfo.Ocurrences)
                            {
                                dtrow["NextExecDate"] = $"Ocurrencias finalizadas";
                            }
                            else
                            {
                                StringBuilder stresultado = new StringBuilder();
                                // Countdown to the next run: 1 day, 2 h, 3 min and 4 s ahead gives
                                // "Días 1, Horas 02:03:04"; under a day only "02:03:04" appears.
                                TimeSpan timeSpanToNextExec = executionInfo.NextExecution - DateTime.Now;
                                if (timeSpanToNextExec.Days != 0)
                                {
                                    stresultado.Append($"Días {timeSpanToNextExec.Days}, Horas ");
                                }
                                stresultado.Append($"{(timeSpanToNextExec.TotalSeconds < 0 ? "-" : "")}{NumberTostring(Math.Abs(timeSpanToNextExec.Hours), 2)}:{NumberTostring(Math.Abs(timeSpanToNextExec.Minutes), 2)}:{NumberTostring(Math.Abs(timeSpanToNextExec.Seconds), 2)}");
                                // The countdown text is used only when the next run is in the
                                // future and nothing is executing; otherwise a specific-date task
                                // that already ran shows "Finalizado" and any other shows "...".
                                if (timeSpanToNextExec.TotalSeconds < 0 || executionInfo.Executing)
                                {
                                    if (row.Periodicity==(int)ServerZeroCore.Global.Enumeradores.ePeriodicidad.FechaEspecifica && executionInfo.Ocurrences>=1)
                                    {
                                        dtrow["NextExecDate"] = "Finalizado";
                                    }
                                    else
                                    {
                                        dtrow["NextExecDate"] = "...";
                                    }
                                }
                                else
                                {
                                    dtrow["NextExecDate"] = stresultado;
                                }
                            }
                        }
                        // These identity columns are written on every tick, so edits to a task's
                        // description or enabled flag reach the grid within one interval.
                        dtrow["Key"] = row.Key;
                        dtrow["TaskType"] = (int)taskInfo.TaskType;
                        dtrow["TaskDescription"] = taskInfo.TaskDescription;
                        dtrow["Periodicity"] = periodicity;
                        dtrow["Enabled"] = row.Enabled;
						dtrow.EndEdit();
                        // New rows are added only after EndEdit, once every column holds a value.
                        if (isnew)
                        {
                            dtScheduledTasks.Rows.Add(dtrow);
                        }
					}
                    catch (Exception ex)
                    {
                        Console.WriteLine(ex.Message);
                    }
                }

				// Keeps the start/stop button in step with the selected row after the refresh.
				ChangeStartStopButtonApparence();
			}
			catch
            {

            }
            finally
            {
				MonitorTimer.Start();
            }
        }
        
		private void TasksbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // bEnableEvents stops a second handler from starting while this one or its modal
            // dialog is running; finally sets it back.
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
					ServerZeroCore.EntityObjects.CLS_GeneralConfig_Info generalConfigInfo = ConfigurationBal.GetEntityGeneralConfig();
					// Tasks cannot be listed until a Windows user name is configured; the user may
					// jump straight to the general configuration.
					if (generalConfigInfo==null || string.IsNullOrWhiteSpace(generalConfigInfo.WinUser))
                    {
                        if (MessageBox.Show("Primero configure el nombre del usuario que se usará para ejecutar aplicaciones. ¿Abrir configuración?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information)==System.Windows.Forms.DialogResult.Yes)
                        {
                            // The flag is set back first so the general configuration handler's
                            // own guard lets it run; the finally below sets it again anyway.
                            bEnableEvents = true;
                            GeneralConfigbarButtonItem.PerformClick();
                        }
                        return;
                    }
					
                    using (TaskListForm taskListForm = new TaskListForm(ConfigurationBal))
                    {
						taskListForm.ShowDialog();
					}
				}
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("TasksbarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        private void MailConfigbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    using (EmailTemplatesForm emailTemplatesForm = new EmailTemplatesForm(ConfigurationBal))
                    {
                        emailTemplatesForm.ShowDialog();
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("MailConfigbarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        private void ScheduleTaskbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
					// With no task definitions there is nothing to schedule, so the user is
					// offered the task list instead.
					if (ConfigurationBal.Configuration.Task.Rows.Count<=0)
                    {
                        if (MessageBox.Show("No existen tareas para programar, ¿Abrir la captura de tareas?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == System.Windows.Forms.DialogResult.Yes)
                        {
                            bEnableEvents = true;
                            TasksbarButtonItem.PerformClick();
                        }
                        return;
                    }
					using (ScheduleTaskForm scheduleTaskForm = new ScheduleTaskForm(ConfigurationBal))
					{
						// The schedule dialog receives the client connection along with the shared
						// configuration.
						scheduleTaskForm.Client = Client;
						scheduleTaskForm.ShowDialog();
					}
				}
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("ScheduleTaskbarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        private void ReprogrambarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    // Acts on the grid's selected row; with none selected the user is told and
                    // nothing opens.
                    DataRow row = Funciones.GetSelectedRow(ScheduledTasksgridView);
                    if (row==null)
                    {
                        MessageBox.Show("No ha seleccionado una tarea programada.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }
					using (ScheduleTaskForm scheduleTaskForm = new ScheduleTaskForm(ConfigurationBal))
                    {
                        // The dialog receives the stored entity for the selected key.
                        scheduleTaskForm.ScheduledTaskInfo = ConfigurationBal.GetEntityScheduledTask(row["Key"].ToString());
                        scheduleTaskForm.ShowDialog();
					}
				}
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("ReprogrambarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        private void UnprogrambarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;

                try
                {
                    DataRow row = Funciones.GetSelectedRow(ScheduledTasksgridView);
                    if (row == null)
                    {
                        MessageBox.Show("No ha seleccionado una tarea programada.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }
					
					ServerZeroCore.EntityObjects.CLS_ScheduledTask_Info scheduledTaskInfo = ConfigurationBal.GetEntityScheduledTask(row["Key"].ToString());
                    // A task already gone from the configuration is left as is, with no prompt.
                    if (scheduledTaskInfo==null)
                    {
                        return;
                    }					
					if (MessageBox.Show($"¿Desprogramar la tarea \"{row["TaskDescription"].ToString()}\"?", "Información", MessageBoxButtons.YesNo, MessageBoxIcon.Information) == System.Windows.Forms.DialogResult.Yes)
                    {
                        ConfigurationBal.DeleteScheduledTask(row["Key"].ToString());

						//Eliminar archivos temporales.
						string taskexecpath = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "TEMP", "TASKEXEC");
						// Cleans TEMP/TASKEXEC next to the executable: a file is deleted when its
						// name without extension is no longer a scheduled task key, so leftovers
						// of any removed task go, not only this one's. A file that cannot be read
						// or deleted is skipped.
						if (System.IO.Directory.Exists(taskexecpath))
						{
							foreach(string file in System.IO.Directory.GetFiles(taskexecpath))
                            {
								try
								{
									string filename = System.IO.Path.GetFileNameWithoutExtension(file);
									if (ConfigurationBal.GetEntityScheduledTask(filename)==null)
                                    {
										System.IO.File.Delete(file);
									}
								}
								catch
                                {

                                }
                            }
						}
					}
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("UnprogrambarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        private void TasksLogbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    // The task log dialog is opened without the shared configuration.
                    using (TaskLogForm taskLogForm = new TaskLogForm())
                    {
                        taskLogForm.ShowDialog();
                    }
                }
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("TasksLogbarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        private void StartSchedulebarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    DataRow row = Funciones.GetSelectedRow(ScheduledTasksgridView);
                    if (row == null)
                    {
                        MessageBox.Show("No ha seleccionado ninguna tarea programada.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                        return;
                    }
                    string Key = row["Key"].ToString();
					// The tick always fills Enabled from the configuration row, so this text is
					// "True" or "False" and parses back to a bool.
					Object Enabled = row["Enabled"].ToString();
                    bool bEnabled = false;
                    if (Enabled != null)
                    {
                        bEnabled = Convert.ToBoolean(Enabled);
                    }
                    StartStopButton(bEnabled);
                    // An enabled task is disabled and its execution file is rewritten with no last
                    // run and attempt 0, resetting its run state; a disabled task is simply
                    // enabled.
                    if (bEnabled)
                    {
                        ConfigurationBal.DisableScheduledTask(Key);

						CLS_Execution_BAL executionBal = new CLS_Execution_BAL();
                        executionBal.SaveFile(new ServerZeroCore.EntityObjects.CLS_Execution_Info()
                        {
                            ScheduledTaskKey = Key,
                            LastExecution = DateTime.MinValue,
                            CurrentAttempt = 0
                        });
					}
                    else
                    {
                        ConfigurationBal.EnableScheduledTask(Key);
					}
					// Runs a tick at once so the grid row and, through
					// ChangeStartStopButtonApparence, the button show the new state without
					// waiting for the timer.
					MonitorTimer_Tick(MonitorTimer, null);
				}
				catch (Exception ex)
                {
                    MessageBox.Show(string.Format("StartSchedulebarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        private void ScheduledTasksgridView_RowStyle(object sender, DevExpress.XtraGrid.Views.Grid.RowStyleEventArgs e)
        {
            try
            {
                // Enabled rows keep the default look unless selected; disabled rows are tinted
                // red, darker when selected or focused.
                Object Enabled = ScheduledTasksgridView.GetRowCellValue(e.RowHandle, "Enabled");
                bool bEnabled = false;
                if (Enabled != null)
                {
                    bEnabled = (bool)Enabled;
                }

                DevExpress.XtraGrid.Views.Grid.GridView View = sender as DevExpress.XtraGrid.Views.Grid.GridView;
                if (View.IsRowSelected(e.RowHandle) || View.FocusedRowHandle == e.RowHandle)
                {
                    if (bEnabled)
                    {
                        e.Appearance.BackColor = Color.FromArgb(220, 220, 255);
                    }
                    else
                    {
                        e.Appearance.BackColor = Color.FromArgb(255, 180, 180);
                    }
                    e.Appearance.ForeColor = Color.Black;
                    // HighPriority lets these colors override the grid's own selection and focus
                    // colors.
                    e.HighPriority = true;
                }
                else
                {
                    if (!bEnabled)
                    {
                        e.Appearance.BackColor = Color.FromArgb(255, 220, 220);
                    }
                }
            }
            catch
            {

            }
        }

        private void ScheduledTasksgridView_Click(object sender, EventArgs e)
        {
            try
            {
                // Only the first selected row decides the button state.
                int[] Rows = Funciones.GetSelectedRows(ScheduledTasksgridView);
                if (Rows == null || Rows.Length <= 0)
                {
                    return;
                }
                System.Data.DataRowView rowview = ScheduledTasksgridView.GetRow(Rows[0]) as System.Data.DataRowView;
                if (rowview == null)
                {
                    return;
                }
                object Enabled = rowview.Row["Enabled"];
                if (Enabled != null)
                {
                    bool bEnabled = (bool)Enabled;
                    StartStopButton(bEnabled);
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ScheduledTasksgridView_Click: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void ScheduledTasksgridView_DoubleClick(object sender, EventArgs e)
        {
            try
            {
                if (!Funciones.IsRow(ScheduledTasksgridView))
                {
                    return;
                }
                // Double-clicking a row opens the same edit dialog as the reprogram button.
                ReprogrambarButtonItem.PerformClick();
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ScheduledTasksgridView_DoubleClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

		private void MainForm_FormClosed(object sender, FormClosedEventArgs e)
        {
            try
            {
                // Closes the client connection when the window closes.
                Client.Disconnect();
			}
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("MainForm_FormClosed: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

		private void GeneralConfigbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    using (GeneralConfigForm generalConfigForm = new GeneralConfigForm(ConfigurationBal))
                    {
                        generalConfigForm.ShowDialog();
                    }
					ServerZeroCore.EntityObjects.CLS_GeneralConfig_Info generalConfigInfo = ConfigurationBal.GetEntityGeneralConfig();
					if (generalConfigInfo!=null)
					{
						// The client reconnects only when the saved port differs from the one in
						// use.
						if (Port != generalConfigInfo.ServicePort)
						{
							Port = generalConfigInfo.ServicePort;
							Client.Disconnect();
							Client.Connect("127.0.0.1", Port, 1000);
						}
					}
				}
				catch (Exception ex)
                {
				    MessageBox.Show(string.Format("GeneralConfigbarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				}
				finally
                {
                    bEnableEvents = true;
                }
            }
        }

		private void ConnectedAppsbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
					using (ConnectedAppsForm connectedAppsForm = new ConnectedAppsForm())
					{
						// Hands the dialog the table built from the latest CONNECTED_CLIENTS
						// response together with the client connection.
						connectedAppsForm.ConnectedApps = ConnectedApps;
						connectedAppsForm.Client = Client;
						connectedAppsForm.ShowDialog();
					}
				}
                catch (Exception ex)
                {
                    MessageBox.Show(string.Format("GeneralConfigbarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }

        /// <summary>
        /// Al eliminar una ScheduledTask
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ScheduledTask_ScheduledTaskRowDeleting(object sender, ServerZeroCore.DS_Configuration.ScheduledTaskRowChangeEvent e)
        {
            try
            {
                // Raised by the typed ScheduledTask table before a row is removed; for a
                // monitoring task its status is sent with false.
                if (e.Action == System.Data.DataRowAction.Delete)
                {
					ServerZeroCore.EntityObjects.CLS_Task_Info taskInfo = ConfigurationBal.GetEntityTask(e.Row.TaskKey);
					if (taskInfo.TaskType == ServerZeroCore.Global.Enumeradores.eTipoTarea.MONITOREAR_APLICACION)
					{
						Funciones.SendMonitoringStatus(ConfigurationBal, Client, taskInfo, false);
					}
				}
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ScheduledTask_ScheduledTaskRowDeleted: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Al cambiar una ScheduledTask
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void ScheduledTask_ScheduledTaskRowChanged(object sender, ServerZeroCore.DS_Configuration.ScheduledTaskRowChangeEvent e)
        {
            try
            {
                // Added and changed rows of monitoring tasks send their status with the default
                // flag; other actions and task types are ignored.
                if (e.Action == System.Data.DataRowAction.Add || e.Action == System.Data.DataRowAction.Change)
                {
					ServerZeroCore.EntityObjects.CLS_Task_Info taskInfo = ConfigurationBal.GetEntityTask(e.Row.TaskKey);
					if (taskInfo.TaskType == ServerZeroCore.Global.Enumeradores.eTipoTarea.MONITOREAR_APLICACION)
					{
						Funciones.SendMonitoringStatus(ConfigurationBal, Client, taskInfo);
					}
				}
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ScheduledTask_ScheduledTaskRowChanged: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

		/// <summary>
		/// Botón para poner la la clave de licencia en el equipo de ServerZero
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void RegisterbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            try
            {
                LicenseCore.BusinessLayer.CLS_LicenciasProxy licenciasProxy = new LicenseCore.BusinessLayer.CLS_LicenciasProxy();
				// Looks up a serial key already registered for this machine by license, program
				// code and PcMac; the dialog appears only when none is found.
				LicenseCore.MinetraLicencias.CLS_ProgramSerialKey_Info programSerialKeyInfo = licenciasProxy.GetProgramSerialKeyByPcMac(LicenseCore.GLOBAL.CONFIG.License, LicenseCore.GLOBAL.CONFIG.ProgramCode, LicenseCore.GLOBAL.CONFIG.PcMac);
				if (programSerialKeyInfo == null)
				{
                    using (LicenseCore.WinForms.LicenseRegistrationForm registrationForm = new LicenseCore.WinForms.LicenseRegistrationForm() { LicenseServiceProxy = licenciasProxy })
                    {
                        registrationForm.Text = "Registrar producto";
                        registrationForm.InstructionsLabelControl.Text = "Introduzca la licencia para este producto";
                        registrationForm.ValidateLicenseSerialKeyXtraUserControl1.ProgramCode = "ServerZero";
                        registrationForm.ValidateLicenseSerialKeyXtraUserControl1.ProductUrl = "";
                        // The dialog's radio group is fixed to its second option and hidden, so
                        // the user only types the serial key.
                        registrationForm.RadioGroup1.SelectedIndex = 1;
                        registrationForm.RadioGroup1.Visible = false;
                        registrationForm.Size = new System.Drawing.Size(420, 260);
                        registrationForm.FormBorderStyle = FormBorderStyle.FixedDialog;
                        registrationForm.MaximizeBox = false;
                        registrationForm.MinimizeBox = false;
                        registrationForm.ValidateLicenseSerialKeyXtraUserControl1.Location = new System.Drawing.Point(50, 80);
                        // The key is stored and registered only when the dialog returns OK and its
                        // control reports the key as valid.
                        if (registrationForm.ShowDialog() == DialogResult.OK && registrationForm.ValidateLicenseSerialKeyXtraUserControl1.IsValid)
                        {
                            LicenseCore.GLOBAL.CONFIG.ProgramSerialKey = registrationForm.SerialKey;
                            string error = licenciasProxy.RegisterProgramSerialKey(LicenseCore.GLOBAL.CONFIG.License, LicenseCore.GLOBAL.CONFIG.ProgramCode, LicenseCore.GLOBAL.CONFIG.ProgramSerialKey, LicenseCore.GLOBAL.CONFIG.PcMac);
                            if (string.IsNullOrWhiteSpace(error))
                            {
                                MessageBox.Show("El registro se ha realizado exitosamente.", "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                            }
                            else
                            {
                                MessageBox.Show($"Ocurrió un error durante el registro: {error}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            }
                            // The configuration is saved whether or not registration returned an
                            // error.
                            LicenseCore.GLOBAL.CONFIG.Save();
                        }
                    }
                }
                else
                {
                    LicenseCore.GLOBAL.CONFIG.ProgramSerialKey = programSerialKeyInfo.ProgramSerialKey;
                    LicenseCore.GLOBAL.CONFIG.Save();
                }

                // The title and button visibility follow whether a serial key is stored after the
                // steps above.
                if (LicenseCore.GLOBAL.CONFIG == null || string.IsNullOrWhiteSpace(LicenseCore.GLOBAL.CONFIG.ProgramSerialKey))
                {
                    this.Text = "ServerZero(DEMO)";
                    RegisterbarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always;
                }
                else
                {
                    this.Text = "ServerZero";
                    RegisterbarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("RegisterbarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        /// <summary>
        /// Convertir un número a texto con formato XX
        /// </summary>
        /// <param name="num"></param>
        /// <returns></returns>
        string NumberTostring(int num, int length)
        {
            // Pads the absolute value with leading zeros up to length and puts back a minus sign:
            // (7, 2) gives "07", (-5, 2) gives "-05" and (123, 2) gives "123", never shortened.
            string str = Math.Abs(num).ToString();
            while (str.Length < length)
            {
                str = "0" + str;
            }
            return string.Format("{0}{1}", num < 0 ? "-" : string.Empty, str);
        }

        /// <summary>
        /// Cambiar el aspecto del botón Iniciar/Detener de acuerdo a lo seleccionado.
        /// </summary>
        void ChangeStartStopButtonApparence()
        {
            // Without a selected row the button keeps its current look.
            DataRow row = Funciones.GetSelectedRow(ScheduledTasksgridView);
            if (row == null)
            {
                return;
            }
            Object Enabled = row["Enabled"].ToString();
            bool bEnabled = false;
            if (Enabled != null)
            {
                bEnabled = Convert.ToBoolean(Enabled);
            }
            StartStopButton(bEnabled);
        }

        /// <summary>
        /// Cambiar el aspecto del botón Iniciar/Detener
        /// </summary>
        void StartStopButton(bool start)
        {
            // LargeimageCollection holds the stop image at 0 and the play image at 1; true shows
            // stop with "Detener", false shows play with "Iniciar", and nothing is set when the
            // button already matches.
            if (start)
            {
                if (StartSchedulebarButtonItem.LargeImageIndex == 1)
                {
                    StartSchedulebarButtonItem.LargeImageIndex = 0;
                    StartSchedulebarButtonItem.Caption = "Detener tarea programada";
                }
            }
            else
            {
                if (StartSchedulebarButtonItem.LargeImageIndex == 0)
                {
                    StartSchedulebarButtonItem.LargeImageIndex = 1;
                    StartSchedulebarButtonItem.Caption = "Iniciar tarea programada";
                }
            }
        }
		void InitializeConnectedApps()
        {
            // Columns are untyped, so every value is stored as a string; EndPoint is the key used
            // by GetConnectedClients.
            ConnectedApps = new DataTable();
            ConnectedApps.Columns.Add("Id");
            ConnectedApps.Columns.Add("Module");
            ConnectedApps.Columns.Add("Name");
            ConnectedApps.Columns.Add("Description");
            ConnectedApps.Columns.Add("Alias");
            ConnectedApps.Columns.Add("EndPoint");
        }

        void GetConnectedClients(string Data)
        {
            try
            {
                ClientsList = LORVAVEX.EVRERA.BusinessLayer.CLS_Json.DeserializeObject(Data, typeof(List<ServerZeroCore.EntityObjects.CLS_Client_Info>)) as List<ServerZeroCore.EntityObjects.CLS_Client_Info>;
                StringBuilder strEndPoints = new StringBuilder();
                // Builds a quoted, comma-separated endpoint list while upserting one row per
                // non-empty endpoint, so each EndPoint appears at most once.
                foreach (ServerZeroCore.EntityObjects.CLS_Client_Info info in ClientsList)
                {
                    if (!string.IsNullOrWhiteSpace(strEndPoints.ToString()))
                    {
                        strEndPoints.Append(",");
                    }
                    strEndPoints.Append($"'{info.EndPoint}'");
                    if (!string.IsNullOrWhiteSpace(info.EndPoint))
                    {
                        DataRow[] FoundRows = ConnectedApps.Select($"EndPoint='{info.EndPoint}'");
                        bool isnew = FoundRows==null ? true : FoundRows.Length == 0;
                        DataRow row = isnew ? ConnectedApps.NewRow() : FoundRows[0];
                        if (info!=null)
                        {
                            row.BeginEdit();                
                            row["Id"] = info.Id;
                            row["Module"] = info.Module;
                            row["Name"] = info.Name;
                            row["Description"] = info.Description;
                            row["Alias"] = info.Alias;
                            row["EndPoint"] = info.EndPoint;
                            row.EndEdit();
                            if (isnew)
                            {
                                ConnectedApps.Rows.Add(row);
                            }
                        }
                    }
                }
                // Rows whose endpoint is missing from the list are removed: endpoints A and B give
                // "[EndPoint] NOT IN ('A','B')". An empty list clears the table.
                if (!string.IsNullOrWhiteSpace(strEndPoints.ToString()))
                {
                    DataRow[] FoundRows = ConnectedApps.Select($"[EndPoint] NOT IN ({strEndPoints.ToString()})");
                    if (FoundRows != null && FoundRows.Length > 0)
                    {
                        foreach (DataRow row in FoundRows)
                        {
                            ConnectedApps.Rows.Remove(row);
                        }
                    }
                }
                else
                {
                    ConnectedApps.Rows.Clear();
                }
            }
            catch (Exception ex)
            {
                // Rethrown with this method's name so Client_OnResponse can log where it failed.
                throw new Exception($"GetConnectedClients: {ex.Message}");
            }
        }

        void GetClientResponse(LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.Response response)
        {
			try
			{
				// Data carries a scheduled task key; the description goes into Message, which the
				// grid shows as each row's preview text. The timer never writes Message, so the
				// text stays until the next response.
				if (response != null && !string.IsNullOrWhiteSpace(response.Data))
				{
					DataRow[] rows = dtScheduledTasks.Select($"{"Key"}='{response.Data}'");
					if (rows != null && rows.Length > 0)
					{
						foreach (DataRow row in rows)
						{
							row["Message"] = response.Description;
						}
					}
				}
			}
			catch (Exception ex)
			{
				throw new Exception($"GetClientResponse: {ex.Message}");
			}
		}

		void GetLicenseStatus(LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient.Response response)
        {
			try
			{
                ServerZeroCore.EntityObjects.CLS_Install_Info info = LORVAVEX.EVRERA.BusinessLayer.CLS_Json.DeserializeObject(response.Data, typeof(ServerZeroCore.EntityObjects.CLS_Install_Info)) as ServerZeroCore.EntityObjects.CLS_Install_Info;
                if (!info.Registered)
                {
                    if (info.DemoIsAvailable)
                    {
                        // Remaining demo days are rounded down and never negative: an end date 2.5
                        // days ahead shows 2.
                        this.Text = $"ServerZero (DEMO), Días restantes: {Math.Max(0, Math.Floor((info.DemoEndDate - DateTime.Now).TotalDays))}";
                    }
                    else
                    {
                        this.Text = "ServerZero (DEMO EXPIRADA)";
                    }
                    RegisterbarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Always;
                }
                else
                {
                    this.Text = "ServerZero";
                    RegisterbarButtonItem.Visibility = DevExpress.XtraBars.BarItemVisibility.Never;
                }
                // Any description from the service is appended after the status, e.g. "ServerZero:
                // " followed by the description.
                if (!string.IsNullOrWhiteSpace(response.Description))
                {
                    this.Text = $"{this.Text}: {response.Description}";
                }
            }
			catch (Exception ex)
			{
				throw new Exception("GetLicenseStatus: " + ex.Message);
			}
		}
	}
}
