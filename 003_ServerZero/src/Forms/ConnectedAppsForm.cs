/*
 * Lists the applications connected to the ServerZero service in a read-only grid bound to the
 * ConnectedApps table that the caller supplies. Opening the form, or clicking Actualizar, sends a
 * GET_CONNECTED_CLIENTS request through Client. The grid only shows whatever rows end up in that
 * table. Both properties must be set before the form is shown, because the grid is bound once on
 * Load and the request goes out right after binding.
 */
using System;
using System.Data;
using System.Windows.Forms;
using DevExpress.XtraBars;
using DevExpress.XtraGrid;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid;
using LORVAVEX.EVRERA.BusinessLayer;

namespace ServerZero.Forms
{
    /// <summary>
    /// Shows the applications connected to the service. It asks the service for the list
    /// (GET_CONNECTED_CLIENTS); the main window puts the answer (CONNECTED_CLIENTS) into
    /// ConnectedApps, the table this grid shows.
    /// </summary>
    public class ConnectedAppsForm : BaseForms.xDefaulForm
    {
        public DataTable ConnectedApps { get; set; }
        public CLS_ServerZeroClient Client { get; set; }

        private GridControl AppsgridControl;
        private GridView AppsgridView;
        private BarButtonItem ActualizarbarButtonItem;

        public ConnectedAppsForm()
        {
            Name = "ConnectedAppsForm";
            Text = "Aplicaciones conectadas";
            // The status bar item shows the form's Name, so it reads ConnectedAppsForm.
            FormNamebarStaticItem.Caption = Name;
            ActualizarbarButtonItem = new BarButtonItem { Caption = "Actualizar", Name = "ActualizarbarButtonItem" };
            ActualizarbarButtonItem.ItemClick += ActualizarbarButtonItem_ItemClick;
            var ribbonPageGroup1 = new DevExpress.XtraBars.Ribbon.RibbonPageGroup { Text = "Aplicaciones" };
            ribbonPageGroup1.ItemLinks.Add(ActualizarbarButtonItem);
            var ribbonPage1 = new DevExpress.XtraBars.Ribbon.RibbonPage { Text = "Inicio" };
            ribbonPage1.Groups.Add(ribbonPageGroup1);
            ribbonControl1.Items.Add(ActualizarbarButtonItem);
            ribbonControl1.Pages.Add(ribbonPage1);

            AppsgridControl = new GridControl { Dock = DockStyle.Fill, Name = "AppsgridControl" };
            AppsgridView = new GridView();
            AppsgridControl.MainView = AppsgridView;
            AppsgridControl.ViewCollection.Add(AppsgridView);
            AppsgridView.GridControl = AppsgridControl;
            AppsgridView.OptionsBehavior.Editable = false;
            AppsgridView.OptionsView.ShowGroupPanel = false;
            // Each column's FieldName has to match a column name of ConnectedApps, or that column
            // stays empty. Index numbers the visible order from 0 (Alias) to 5 (Id).
            int Index = 0;
            foreach (var (Field, Caption) in new[] { ("Alias", "Alias"), ("Name", "Nombre"), ("Module", "Módulo"), ("Description", "Descripción"), ("EndPoint", "Dirección"), ("Id", "Id") })
                AppsgridView.Columns.Add(new GridColumn { Caption = Caption, FieldName = Field, Visible = true, VisibleIndex = Index++ });
            Controls.Add(AppsgridControl);
            // Brought to the front so its Fill docking takes only the space left between the
            // ribbon and the status bar.
            AppsgridControl.BringToFront();
            ClientSize = new System.Drawing.Size(784, 400);
            StartPosition = FormStartPosition.CenterParent;
            Load += ConnectedAppsForm_Load;
        }

        private void ConnectedAppsForm_Load(object sender, EventArgs e)
        {
            // The grid is bound only here, so ConnectedApps must be assigned before the form
            // loads. A table assigned to the property later is not shown.
            AppsgridControl.DataSource = ConnectedApps;
            // Runs the Actualizar handler, so the list is requested as soon as the form opens.
            ActualizarbarButtonItem.PerformClick();
        }

        private void ActualizarbarButtonItem_ItemClick(object sender, ItemClickEventArgs e)
        {
            // While a request is being sent the flag is false and further clicks are ignored. The
            // finally block sets it back even when sending fails.
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    // The service answers with CONNECTED_CLIENTS, which the main window merges into
                    // ConnectedApps.
                    Client.SendRequest(new CLS_ServerZeroClient.Request { Id = "GET_CONNECTED_CLIENTS", ResquestType = CLS_ServerZeroClient.eRequestType.GET_MONITORING_STATUS });
                }
                catch (Exception ex)
                {
                    // A failed send, including a call made while Client is still null, is reported
                    // here and the form stays open.
                    MessageBox.Show(string.Format("ActualizarbarButtonItem_ItemClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }
    }
}
