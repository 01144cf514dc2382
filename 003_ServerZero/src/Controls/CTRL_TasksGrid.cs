/*
 * Grid of tasks whose type column is drawn by an image combo editor that maps each integer task
 * type to an icon and a name. The owner supplies the task table through SetDataSource.
 */
using System;
using System.Windows.Forms;

namespace ServerZero.Controls
{
    public partial class CTRL_TasksGrid : UserControl
    {
        #region Constructor

        public CTRL_TasksGrid()
        {
            InitializeComponent();
        }

        #endregion Constructor

        #region Eventos Load

        private void CTRL_TasksGrid_Load(object sender, EventArgs e)
        {
            // Each load builds a new editor with text shown next to each icon.
            TaskTypegridColumn.ColumnEdit = ServerZero.Global.Funciones.GetTaskTypesrepositoryItemImageComboBox();
        }

        #endregion Eventos Load

        #region Metodos Public

        public void SetDataSource(ServerZeroCore.DS_Configuration.TaskDataTable Tasks)
        {
            TareasgridControl.DataSource = Tasks;
        }

        #endregion Metodos Public
    }
}
