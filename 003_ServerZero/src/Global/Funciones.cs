/*
 * Static helpers for the forms. They place one box centred on another and read the grid row under
 * the mouse or the first selected row. They send a task's application-monitoring status through
 * the server client. They also build the task-type icon editor. Its items and icons are built in
 * step: each item's image index, 0 to 9, points into the image collection in the order the images
 * were added.
 */
using DevExpress.Utils;
using DevExpress.XtraEditors.Controls;
using DevExpress.XtraEditors.Repository;
using DevExpress.XtraGrid.Views.Grid.ViewInfo;
using LORVAVEX.EVRERA.BusinessLayer;
using ServerZero.Classes;
using ServerZeroCore.Global;
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraGrid.Views.Grid;
using ServerZeroCore.EntityObjects;
using static LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient;

namespace ServerZero.Global
{
    class Funciones
    {
        #region Metodos Public

        /// <summary>
        /// Returns a top-left corner that centres a box of Size1 over a box of Size2 placed at
        /// Location. Example: Location (500,400), Size1 (200,100) and Size2 (400,300) give X = 500
        /// − (−200)/2 = 600 and Y = 400 − (−200)/2 = 500. Integer division drops half a pixel when
        /// a difference is odd.
        /// </summary>
        public static Point CalculateCenter(Point Location, Size Size1, Size Size2)
        {
            Point m_NewLocation = new Point();
            m_NewLocation.X = Location.X - (Size1.Width - Size2.Width) / 2;
            m_NewLocation.Y = Location.Y - (Size1.Height - Size2.Height) / 2;
            return m_NewLocation;
        }

        public static DataRow GetSelectedRow(DevExpress.XtraGrid.Views.Grid.GridView gv)
        {
            System.Collections.Generic.List<int> m_rows;

            m_rows = new System.Collections.Generic.List<int>();
            var rws = gv.GetSelectedRows();
            // Keeps only the first selected handle that is not a group row, then stops.
            foreach (int m_int in rws)
            {
                if (!gv.IsGroupRow(m_int))
                {
                    m_rows.Add(m_int);
                    break;
                }
            }

            if (m_rows.Count > 0)
            {
                // Returns the underlying DataRow only when the view is bound to DataRowView
                // objects; otherwise, or with no usable selection, it returns null.
                var m_row = gv.GetRow(m_rows[0]) as DataRowView;
                if (m_row != null)
                {
                    return m_row.Row;
                }
            }
            return null;
        }

        /// <summary>
        /// Reads Control.MousePosition at the moment of the call, so the result describes the
        /// cursor at that time. It returns all selected handles only while the cursor is over a
        /// row, otherwise null.
        /// </summary>
        public static int[] GetSelectedRows(DevExpress.XtraGrid.Views.Grid.GridView m_view)
        {

            // Get the clicked cell
            Point gridPoint = m_view.GridControl.PointToClient(Control.MousePosition);
            GridHitInfo m_hi = m_view.CalcHitInfo(gridPoint);
            if (m_hi != null && m_hi.InRow)
            {
                return m_view.GetSelectedRows();
            }
            return null;
        }

        public static bool IsRow(DevExpress.XtraGrid.Views.Grid.GridView m_view)
        {
            // Get the clicked cell
            Point gridPoint = m_view.GridControl.PointToClient(Control.MousePosition);
            GridHitInfo m_hi = m_view.CalcHitInfo(gridPoint);
            // True only when the cursor is over a data row; group rows count as false.
            return ((m_hi != null) && m_hi.InRow && (!m_hi.InGroupRow));
        }

        public static int GetRowHandle(DevExpress.XtraGrid.Views.Grid.GridView m_view)
        {
            // Get the clicked cell
            Point gridPoint = m_view.GridControl.PointToClient(Control.MousePosition);
            GridHitInfo m_hi = m_view.CalcHitInfo(gridPoint);
            // CTRL_Tasks calls this on a grid click and checks the handle with IsValidRowHandle
            // before using it.
            return m_hi.RowHandle;
        }
        
        /// <summary>
        /// Asks the configuration layer whether the task's application is monitored and passes the
        /// answer to the overload below. Nothing happens unless the task is non-null, has a
        /// non-blank AppId and is an application-monitoring task.
        /// </summary>
        public static void SendMonitoringStatus(ServerZeroCore.BusinessLayer.CLS_Configuration_BAL ConfigurationBal, CLS_ServerZeroClient Client, CLS_Task_Info TaskInfo)
        {
            try
            {
                if (TaskInfo != null && !string.IsNullOrWhiteSpace(TaskInfo.AppId) && TaskInfo.TaskType == Enumeradores.eTipoTarea.MonitorearAplicacion)
                {
                    var IsMonitoring = ConfigurationBal.ApplicationIsMonitoring(TaskInfo.AppId, TaskInfo.Title);
                    SendMonitoringStatus(ConfigurationBal, Client, TaskInfo, IsMonitoring);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("SendMonitoringStatus: {0}", ex.Message));
            }
        }

        /// <summary>
        /// Sends one fire-and-forget request whose Id depends on IsMonitoring and whose data is
        /// AppId and Title joined by "&lt;|&gt;". The same filter as the other overload applies.
        /// Errors are rethrown with the method name in front of the original message.
        /// </summary>
        public static void SendMonitoringStatus(ServerZeroCore.BusinessLayer.CLS_Configuration_BAL ConfigurationBal, CLS_ServerZeroClient Client, CLS_Task_Info TaskInfo, bool IsMonitoring)
        {
            try
            {
                if (TaskInfo != null && !string.IsNullOrWhiteSpace(TaskInfo.AppId) && TaskInfo.TaskType == Enumeradores.eTipoTarea.MonitorearAplicacion)
                {
                    var m_Request = new CLS_ServerZeroClient.Request();
                    m_Request.Id = IsMonitoring ? "SEND_MONITORING_STATUS" : "SEND_NOT_MONITORING_STATUS";
                    m_Request.ResquestType = eRequestType.FireAndForget;
                    m_Request.Data = string.Format("{0}<|>{1}", TaskInfo.AppId, TaskInfo.Title);
                    Client.SendRequest(m_Request);
                }
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("SendMonitoringStatus: {0}", ex.Message));
            }
        }

        #region TaskTypes

        /// <summary>
        /// Builds a new collection on each call. The add order fixes each image's index, from 0 for
        /// the first to 9 for the tenth, and GetTaskTypesImageComboBoxItem relies on that order.
        /// </summary>
        public static ImageCollection GetTaskTypesImages()
        {
            try
            {
                ImageCollection m_ImageCollection = new ImageCollection();

                //1
                m_ImageCollection.AddImage(Properties.Resources.ejecutar_aplicacion_16x16);
                //2
                m_ImageCollection.AddImage(Properties.Resources.lista_de_tareas_16x16);
                //3
                m_ImageCollection.AddImage(Properties.Resources.enviar_correo_16x16);
                //4
                m_ImageCollection.AddImage(Properties.Resources.enviar_notificacion_push_16x16);
                //5
                m_ImageCollection.AddImage(Properties.Resources.monitorear_applicacion_16x16);
                //6
                m_ImageCollection.AddImage(Properties.Resources.monitorear_base_de_datos_16x16);
                //7
                m_ImageCollection.AddImage(Properties.Resources.monitorear_equipo_en_red_16x16);
                //8
                m_ImageCollection.AddImage(Properties.Resources.ejecutar_proceso_16x16);
                //9
                m_ImageCollection.AddImage(Properties.Resources.solicitud_de_notificacion_16x16);
                //10
                m_ImageCollection.AddImage(Properties.Resources.solicitud_de_notificacion_ws_16x16);

                return m_ImageCollection;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetTaskImages: {0}", ex.Message));
            }
        }

        public static RepositoryItemImageComboBox GetTaskTypesrepositoryItemImageComboBox()
        {
            return GetTaskTypesrepositoryItemImageComboBox(true);
        }

        /// <summary>
        /// One collection serves both the large and the small images. With ShowText false, every
        /// item's description is blanked so that only icons appear.
        /// </summary>
        public static RepositoryItemImageComboBox GetTaskTypesrepositoryItemImageComboBox(bool ShowText)
        {
            try
            {
                ImageCollection m_ImageCollection = GetTaskTypesImages();

                RepositoryItemImageComboBox m_repositoryItemImageComboBox = new RepositoryItemImageComboBox();
                m_repositoryItemImageComboBox.AutoHeight = false;
                m_repositoryItemImageComboBox.LargeImages = m_ImageCollection;
                m_repositoryItemImageComboBox.SmallImages = m_ImageCollection;
                m_repositoryItemImageComboBox.Items.AddRange(GetTaskTypesImageComboBoxItem());

                if (!ShowText)
                {
                    foreach (ImageComboBoxItem Item in m_repositoryItemImageComboBox.Items)
                    {
                        Item.Description = string.Empty;
                    }
                }

                return m_repositoryItemImageComboBox;
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetTaskTypesrepositoryItemImageComboBox: {0}", ex.Message));
            }
        }
        
        /// <summary>
        /// Each item pairs a shown name, the task type's integer value as its stored value and an
        /// image index. For example, "Monitorear aplicación" stores MONITOREAR_APLICACION and shows
        /// image 4, the fifth icon added. Reordering either list breaks this pairing.
        /// </summary>
        public static ImageComboBoxItem[] GetTaskTypesImageComboBoxItem()
        {
            try
            {
                return new ImageComboBoxItem[] {
                    //1
                    new ImageComboBoxItem("Ejecutar aplicación", (int)Enumeradores.eTipoTarea.EJECUTAR_APLICACION, 0),
                    //2
                    new ImageComboBoxItem("Ejecutar lista de tareas", (int)Enumeradores.eTipoTarea.LISTA_DE_TAREAS, 1),
                    //3
                    new ImageComboBoxItem("Enviar correo", (int)Enumeradores.eTipoTarea.ENVIAR_CORREO, 2),
                    //4
                    new ImageComboBoxItem("Enviar notificación push", (int)Enumeradores.eTipoTarea.ENVIAR_NOTIFICACION_PUSH, 3),
                    //5
                    new ImageComboBoxItem("Monitorear aplicación", (int)Enumeradores.eTipoTarea.MONITOREAR_APLICACION, 4),
                    //6
                    new ImageComboBoxItem("Monitorear base de datos", (int)Enumeradores.eTipoTarea.MONITOREAR_BASE_DE_DATOS, 5),
                    //7
                    new ImageComboBoxItem("Monitorear equipo en red", (int)Enumeradores.eTipoTarea.MONITOREAR_EQUIPO_EN_RED, 6),
                    //8
                    new ImageComboBoxItem("Ejecutar proceso", (int)Enumeradores.eTipoTarea.EJECUTAR_PROCESO, 7),
                    //9
                    new ImageComboBoxItem("Solicitud de notificación", (int)Enumeradores.eTipoTarea.SOLICITUD_DE_NOTIFICACION, 8),
                    //10
                    new ImageComboBoxItem("Solicitud de notificación por web service", (int)Enumeradores.eTipoTarea.SOLICITUD_DE_NOTIFICACION_POR_WEB_SERVICE, 9),
                };
            }
            catch (Exception ex)
            {
                throw new Exception(string.Format("GetTaskTypesImageComboBoxItem: {0}", ex.Message));
            }
        }

        #endregion TaskTypes

        #endregion Metodos Public
    }
}
