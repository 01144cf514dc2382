/*
 * Lets the user pick one row from a caller-supplied parameter table and returns a text built from
 * it. The caller sets dtParameters before showing the form. Load binds the table to the grid, and
 * a double-click on a row writes a formatted text into the edit box, which the user may still
 * change. Aceptar then copies that text into SelectedParam and sets DialogResult.OK.
 */
using System;
using System.Data;
using System.Linq;
using System.Windows.Forms;

namespace ServerZero.Forms
{
    public partial class ParameterSelectionForm : BaseForms.xDefaulForm
    {
        /// <summary>
        /// Recibe los parámetros disponibles con Columnas : [Parameter, Description].
        /// </summary>
        public DataTable dtParameters { get; set; }

        /// <summary>
        /// Regresa el parámetro que se selecion.
        /// </summary>
        public string SelectedParam { get; set; }

        public ParameterSelectionForm()
        {
            InitializeComponent();

            FormNamebarStaticItem.Caption = this.Name; //Nombre del Form
        }

        private void ParameterSelectionForm_Load(object sender, EventArgs e)
        {
            try
            {
                // Both checks run before binding. A null table, or one without a "Parameter"
                // column, goes to the catch, which warns and closes the form without a result.
                if (dtParameters == null)
                    throw new Exception("No se recibió la tabla de parámetros");

                if (!dtParameters.Columns.Contains("Parameter"))
                    throw new Exception("No existe la columna \"Parameter\".");

                ParamsgridControl.DataSource = dtParameters;
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ParameterSelectionForm_Load: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                this.Close();
            }
        }

        private void ParamsgridView_DoubleClick(object sender, EventArgs e)
        {
            try
            {
                DataRow selectedRow = ServerZero.Global.Funciones.GetSelectedRow(ParamsgridView);

                if (selectedRow == null)
                    return;

                // The row's Parameter value follows the fixed prefix "&USR &PASS ", so a value of
                // X gives "&USR &PASS X". Any text already in the box is replaced.
                ParamtextEdit.Text = string.Format("&USR &PASS {0}", selectedRow["Parameter"].ToString());
            }
            catch (Exception ex)
            {
                MessageBox.Show(string.Format("ParamsgridView_DoubleClick: {0}", ex.Message), "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        private void AceptarbarButtonItem_ItemClick(object sender, DevExpress.XtraBars.ItemClickEventArgs e)
        {
            try
            {
                if (string.IsNullOrWhiteSpace(ParamtextEdit.Text))
                {
                    ParamtextEdit.Focus();
                    // The throw is caught below, which clears SelectedParam and leaves the form
                    // open so the user can type a value.
                    throw new Exception("No ha indicado el parámetro a utilizar.");
                }

                this.SelectedParam = ParamtextEdit.Text;

                this.DialogResult = DialogResult.OK;
            }
            catch (Exception ex)
            {
                this.SelectedParam = null;

                MessageBox.Show(ex.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }
    }
}
