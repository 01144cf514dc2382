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
            if (Directory.Exists(CLS_Bitacora_BAL.BitacoraPath)) Directory.Delete(CLS_Bitacora_BAL.BitacoraPath, true);
            CLS_Bitacora_BAL.Save(new CLS_Bitacora_Info { TaskType = "EJECUTAR_APLICACION", Description = "Respaldo", ExecutingMode = "PROGRAMADO", ExecutionKey = "k1", ExecutionDate = DateTime.Now, Success = true, Status = "Ejecutada correctamente" });
            CLS_Bitacora_Info failed = new CLS_Bitacora_Info { TaskType = "MONITOREAR_EQUIPO_EN_RED", Description = "Equipo", ExecutingMode = "PROGRAMADO", ExecutionKey = "k2", ExecutionDate = DateTime.Now, Success = false, Status = "No disponible" };
            CLS_Bitacora_BAL.Save(failed);
            // Yesterday's log, as the service leaves it (one file per day).
            string today = Path.Combine(CLS_Bitacora_BAL.BitacoraPath, DateTime.Now.ToString("yyyMMdd") + ".log");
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
                Assert.Equal($"{50f:0.00}%", figures.Rows[2]["Value"]);
                Assert.Equal("1", figures.Rows[10]["Value"]);

                UI.Get<DevExpress.XtraEditors.RadioGroup>(form, "radioGroup1").SelectedIndex = 1;
                UI.Get<DevExpress.XtraEditors.DateEdit>(form, "StartdateEdit").DateTime = DateTime.Now.AddDays(-1);
                UI.Get<DevExpress.XtraEditors.DateEdit>(form, "EnddateEdit").DateTime = DateTime.Now;
                UI.Click(form, "FindsimpleButton_Click");
                Assert.Equal(4, log.Count);
                Assert.Equal("2", figures.Rows[0]["Value"]);
                Assert.Equal("2", figures.Rows[4]["Value"]);

                // Exportar a Excel: the file name is typed in the save dialog; the written file goes through
                // xdg-open to the stand-in spreadsheet program of stubs/MailClient, which lists the files it opens.
                string file = Path.Combine(Path.GetTempPath(), "bitacora-" + Guid.NewGuid().ToString("N") + ".xls"), opened = file + ".opened", home = file + ".home";
                var repo = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
                while (!Directory.Exists(Path.Combine(repo.FullName, "stubs"))) repo = repo.Parent;
                string client = Path.Combine(repo.FullName, "stubs", "MailClient");
                var env = new Dictionary<string, string> { ["PATH"] = client + ":" + Environment.GetEnvironmentVariable("PATH"), ["XDG_DATA_DIRS"] = client + ":/usr/share",
                    ["XDG_DATA_HOME"] = home, ["XDG_CONFIG_HOME"] = home, ["SPREADSHEET_OPENED"] = opened };
                var saved = env.Keys.ToDictionary(k => k, Environment.GetEnvironmentVariable);
                UI.WhenShown<Form>(dialog =>
                {
                    dialog.Controls.OfType<ComboBox>().First(c => c.GetType() == typeof(ComboBox) && c.Text == "").Text = file;
                    dialog.Controls.OfType<Button>().First(b => b.Text == "Save").PerformClick();
                }, dialog => dialog.GetType().Name == "DialogForm");
                try
                {
                    foreach (var kv in env) Environment.SetEnvironmentVariable(kv.Key, kv.Value);
                    UI.Click(form, "ExpExcelbarButtonItem_ItemClick");
                }
                finally
                {
                    foreach (var kv in saved) Environment.SetEnvironmentVariable(kv.Key, kv.Value);
                }
                for (int i = 0; i < 100 && !File.Exists(opened); i++) UI.DoEvents(100);
                Assert.Equal(file + "\n", File.ReadAllText(opened));
                Assert.True(new FileInfo(file).Length > 0);
            }
        }
    }
}
