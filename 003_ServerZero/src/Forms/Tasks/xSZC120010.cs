/*
 * Lets the user pick the type for a new task. The list is filled with the task-type items,
 * CheckFields demands a selection, and Save copies the selected item's Value into TaskTypeSelected
 * for the caller to read.
 */
using System;
using System.Windows.Forms;
using DevExpress.XtraEditors.Controls;
using ServerZero.Global;
using static ServerZeroCore.Global.Enumeradores;

namespace ServerZero.Forms.Tasks
{
    /// <summary>
    /// Picks the type of a new task among the task types (double click or Aceptar).
    /// </summary>
    public class xSZC120010 : BaseForms.xDefaultDialogForm
    {
        public eTipoTarea TaskTypeSelected { get; set; } = eTipoTarea.Ninguna;
        private ListBox TaskTypeslistBox;

        public xSZC120010()
        {
            Name = "xSZC120010";
            Text = "Tipo de tarea";
            FormNamebarStaticItem.Caption = Name;
            TaskTypeslistBox = AddField("Tipo de tarea", new ListBox { DisplayMember = nameof(ImageComboBoxItem.Description), IntegralHeight = false }, 230);
            TaskTypeslistBox.Items.AddRange(Funciones.GetTaskTypesImageComboBoxItem());
            // A double click on empty space leaves SelectedIndex at -1 and is ignored. On an item,
            // it acts like pressing Aceptar.
            TaskTypeslistBox.DoubleClick += (s, e) => { if (TaskTypeslistBox.SelectedIndex >= 0) AceptarsimpleButton.PerformClick(); };
            ClientSize = new System.Drawing.Size(420, 380);
        }

        protected override void CheckFields()
        {
            if (TaskTypeslistBox.SelectedItem == null)
            {
                TaskTypeslistBox.Focus();
                throw new Exception("Seleccione el tipo de tarea.");
            }
        }

        /// <summary>
        /// Value is boxed, so it is unboxed to int before the enum cast. CheckFields rejects a null
        /// SelectedItem.
        /// </summary>
        protected override void Save() => TaskTypeSelected = (eTipoTarea)(int)((ImageComboBoxItem)TaskTypeslistBox.SelectedItem).Value;
    }
}
