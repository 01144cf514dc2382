/*
 * Checks the task log window, which reads daily files from CLS_Bitacora_BAL.BitacoraPath. The test
 * writes today's log with one successful and one failed execution and copies it as yesterday's. It
 * then opens TaskLogForm and checks the list and the figures in dtCifras, first for the default
 * date and then for a two-day range. Last it exports to Excel through the save dialog and checks
 * the file that xdg-open received.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ServerZero.Forms;
using ServerZeroCore.BusinessLayer;
using ServerZeroCore.EntityObjects;
using Xunit;

namespace ServerZero.Tests
{
    public class TaskLogFormTests
    {
        [Fact]
        public void LogOfADateAndOfARangeWithItsControlFigures()
        {
            // Emptying the folder first makes the counts below include only the entries this test
            // saves.
            if (Directory.Exists(CLS_Bitacora_BAL.BitacoraPath)) Directory.Delete(CLS_Bitacora_BAL.BitacoraPath, true);
            CLS_Bitacora_BAL.Save(new CLS_Bitacora_Info { TaskType = "EJECUTAR_APLICACION", Description = "Respaldo", ExecutingMode = "PROGRAMADO", ExecutionKey = "k1", ExecutionDate = DateTime.Now, Success = true, Status = "Ejecutada correctamente" });
            CLS_Bitacora_Info failed = new CLS_Bitacora_Info { TaskType = "MONITOREAR_EQUIPO_EN_RED", Description = "Equipo", ExecutingMode = "PROGRAMADO", ExecutionKey = "k2", ExecutionDate = DateTime.Now, Success = false, Status = "No disponible" };
            CLS_Bitacora_BAL.Save(failed);
            // Yesterday's log, as the service leaves it (one file per day).
            string today = Path.Combine(CLS_Bitacora_BAL.BitacoraPath, DateTime.Now.ToString("yyyMMdd") + ".log");
            // The copy gives yesterday the same two entries, so the range search later finds four.
            File.Copy(today, Path.Combine(CLS_Bitacora_BAL.BitacoraPath, DateTime.Now.AddDays(-1).ToString("yyyMMdd") + ".log"));

            using (var form = new TaskLogForm())
            {
                form.Show();
                UI.DoEvents(100);
                var log = UI.Get<List<CLS_Bitacora_Info>>(form, "BitacoraList");
                var figures = UI.Get<DataTable>(form, "dtCifras");
                Assert.Equal(2, log.Count);
                Assert.Equal("1", figures.Rows[0]["Value"]);
                Assert.Equal("1", figures.Rows[1]["Value"]);
                // One success out of two gives 50.00%, formatted under the current culture like
                // the expected string.
                Assert.Equal($"{50f:0.00}%", figures.Rows[2]["Value"]);
                Assert.Equal("1", figures.Rows[10]["Value"]);

                // Buscar before any option is touched: "Fecha especifica" is the one selected.
                UI.Click(form, "FindsimpleButton_Click");
                // Buscar with the default option keeps the same two entries.
                Assert.Equal(2, log.Count);
                UI.Get<DevExpress.XtraEditors.RadioGroup>(form, "radioGroup1").SelectedIndex = 1;
                UI.Get<DevExpress.XtraEditors.DateEdit>(form, "StartdateEdit").DateTime = DateTime.Now.AddDays(-1);
                UI.Get<DevExpress.XtraEditors.DateEdit>(form, "EnddateEdit").DateTime = DateTime.Now;
                UI.Click(form, "FindsimpleButton_Click");
                // Index 1 searches from yesterday to today, which holds both days' entries: 4
                // rows, with figure rows 0 and 4 becoming 2.
                Assert.Equal(4, log.Count);
                Assert.Equal("2", figures.Rows[0]["Value"]);
                Assert.Equal("2", figures.Rows[4]["Value"]);

                // Exportar a Excel: the file name is typed in the save dialog; the written file goes through
                // xdg-open to the stand-in spreadsheet program of stubs/MailClient, which lists the files it opens.
                string file = Path.Combine(Path.GetTempPath(), "bitacora-" + Guid.NewGuid().ToString("N") + ".xls"), home = file + ".home";
                UI.WhenShown<Form>(dialog =>
                {
                    // The file name goes into the plain ComboBox whose text is empty; the dialog
                    // itself is chosen by its type name DialogForm.
                    dialog.Controls.OfType<ComboBox>().First(c => c.GetType() == typeof(ComboBox) && c.Text == "").Text = file;
                    dialog.Controls.OfType<Button>().First(b => b.Text == "Save").PerformClick();
                }, dialog => dialog.GetType().Name == "DialogForm");
                // The opener must list exactly the exported file followed by a newline, and the
                // written file must be non-empty.
                Assert.Equal(file + "\n", StandIn.ThroughXdgOpen(() => UI.Click(form, "ExpExcelbarButtonItem_ItemClick"), home, Path.Combine(home, "opened.log")));
                Assert.True(new FileInfo(file).Length > 0);
            }
        }
    }
}
