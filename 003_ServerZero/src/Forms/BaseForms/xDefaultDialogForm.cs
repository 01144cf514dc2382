using System;
using System.Drawing;
using System.Windows.Forms;
using DevExpress.XtraEditors;

namespace ServerZero.Forms.BaseForms
{
    /// <summary>
    /// Code-built dialog on the ribbon base: one row per field (caption and editor) and the
    /// Aceptar/Cancelar buttons. Aceptar checks the fields (CheckFields throws the message to
    /// show) and then saves (Save); the dialog closes with OK only when both succeed.
    /// </summary>
    public class xDefaultDialogForm : xDefaulForm
    {
        protected TableLayoutPanel FieldstableLayoutPanel;
        protected SimpleButton AceptarsimpleButton;
        protected SimpleButton CancelarsimpleButton;

        public xDefaultDialogForm()
        {
            FieldstableLayoutPanel = new TableLayoutPanel { Dock = DockStyle.Fill, ColumnCount = 2, AutoScroll = true, Padding = new Padding(8) };
            FieldstableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.AutoSize));
            FieldstableLayoutPanel.ColumnStyles.Add(new ColumnStyle(SizeType.Percent, 100));
            AceptarsimpleButton = new SimpleButton { Text = "Aceptar", Name = "AceptarsimpleButton", Size = new Size(90, 26) };
            CancelarsimpleButton = new SimpleButton { Text = "Cancelar", Name = "CancelarsimpleButton", Size = new Size(90, 26), DialogResult = DialogResult.Cancel };
            AceptarsimpleButton.Click += AceptarsimpleButton_Click;
            var Buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, Height = 36, FlowDirection = FlowDirection.RightToLeft, Padding = new Padding(4) };
            Buttons.Controls.AddRange(new Control[] { CancelarsimpleButton, AceptarsimpleButton });
            Controls.Add(Buttons);
            Controls.Add(FieldstableLayoutPanel);
            // Docking order: ribbon on top, status bar at the very bottom, the buttons above it.
            Buttons.BringToFront();
            FieldstableLayoutPanel.BringToFront();
            // A dialog's ribbon has no pages, so it keeps only its top strip (as in ScheduleTaskForm).
            ribbonControl1.Height = 58;
            CancelButton = CancelarsimpleButton;
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            IconOptions.ShowIcon = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(480, 360);
        }

        /// <summary>
        /// Adds a row with the caption and the editor (stretched to the width) and returns the editor.
        /// </summary>
        protected T AddField<T>(string Caption, T Editor, int Height = 0) where T : Control
        {
            int Row = FieldstableLayoutPanel.RowCount++;
            FieldstableLayoutPanel.RowStyles.Add(Height > 0 ? new RowStyle(SizeType.Absolute, Height) : new RowStyle(SizeType.AutoSize));
            FieldstableLayoutPanel.Controls.Add(new Label { Text = Caption, AutoSize = true, Anchor = AnchorStyles.Left | AnchorStyles.Top, Margin = new Padding(3, 6, 3, 3) }, 0, Row);
            Editor.Dock = DockStyle.Fill;
            FieldstableLayoutPanel.Controls.Add(Editor, 1, Row);
            return Editor;
        }

        /// <summary>
        /// Adds a row with a whole-number editor from 0 to MaxValue.
        /// </summary>
        protected SpinEdit AddSpinField(string Caption, decimal MaxValue)
        {
            var Editor = new SpinEdit();
            Editor.Properties.IsFloatValue = false;
            Editor.Properties.MaxValue = MaxValue;
            return AddField(Caption, Editor);
        }

        /// <summary>
        /// Throws the message when the editor is blank, after focusing it.
        /// </summary>
        protected static void Required(Control Editor, string Message)
        {
            if (string.IsNullOrWhiteSpace(Editor.Text))
            {
                Editor.Focus();
                throw new Exception(Message);
            }
        }

        protected virtual void CheckFields() { }

        protected virtual void Save() { }

        private bool FormIsValid()
        {
            try
            {
                CheckFields();
                return true;
            }
            catch (Exception ae)
            {
                _ = MessageBox.Show(ae.Message, "Información", MessageBoxButtons.OK, MessageBoxIcon.Information);
                return false;
            }
        }

        private void AceptarsimpleButton_Click(object sender, EventArgs e)
        {
            if (bEnableEvents)
            {
                bEnableEvents = false;
                try
                {
                    _ = AceptarsimpleButton.Focus();
                    if (FormIsValid())
                    {
                        Save();
                        DialogResult = DialogResult.OK;
                    }
                }
                catch (Exception ae)
                {
                    _ = MessageBox.Show($"AceptarsimpleButton_Click: {ae.Message}", "Información", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
                finally
                {
                    bEnableEvents = true;
                }
            }
        }
    }
}
