// Sample plug-in for ServerZero's "execute process" task (EJECUTAR_PROCESO), standing in for the outside plug-ins
// that LORVAVEX.EVRERA's CLS_AssemblyManager loads: a public class with ExecuteOption(Id, Parameters) returning
// OK, Description and Data. It does a plug-in's part: connects a ServerZero socket client under the Id it gets
// (to the ServicePort of the ServerZero configuration of the folder it runs in), answers ServerZero's status
// probes with its progress, and returns its result.
// The job: Parameters is a folder; it counts the lines of each file in it. Data is a DataSet XML (table Archivos).
using LORVAVEX.EVRERA.BusinessLayer;
using ServerZeroCore.BusinessLayer;
using System;
using System.Data;
using System.IO;
using System.Threading;
using static LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient;

namespace SamplePlugin
{
    public class LineCounter
    {
        private string Progress = "Conectado, sin iniciar.";
        private readonly ManualResetEvent Connected = new ManualResetEvent(false);
        private readonly ManualResetEvent FinalProgressSent = new ManualResetEvent(false);
        private bool Finished;

        public Response ExecuteOption(string Id, string Parameters)
        {
            var client = new CLS_ServerZeroClient(new Client_Info { Id = Id, Module = "SamplePlugin", Name = "Contador de líneas", Monitorable = false });
            client.OnServerZeroConnection += status => { if (status.IsConnected) Connected.Set(); };
            client.OnResquest += (sender, request) =>
            {
                if (request.ResquestType != eRequestType.TEST_CLIENT) return;
                bool finished = Finished;
                sender.SendResponse(new Response(request.Id) { OK = true, Description = Progress });
                if (finished) FinalProgressSent.Set();
            };
            client.Connect("127.0.0.1", new CLS_Configuration_BAL().GetEntityGeneralConfig().ServicePort, 1000);
            try
            {
                Connected.WaitOne(10000);
                string[] files = Directory.GetFiles(Parameters);
                var table = new DataTable("Archivos");
                table.Columns.Add("Archivo", typeof(string));
                table.Columns.Add("Lineas", typeof(int));
                for (int i = 0; i < files.Length; i++)
                {
                    Progress = string.Format("Archivo {0} de {1}: {2}", i + 1, files.Length, Path.GetFileName(files[i]));
                    table.Rows.Add(Path.GetFileName(files[i]), File.ReadAllLines(files[i]).Length);
                }
                int lines = 0;
                foreach (DataRow row in table.Rows) lines += (int)row["Lineas"];
                var result = new DataSet("Resultado");
                result.Tables.Add(table);
                Progress = string.Format("Terminado: {0} archivo(s), {1} línea(s).", files.Length, lines);
                Finished = true;
                // ServerZero probes every few seconds: wait (a while at most) until it has read the final progress.
                FinalProgressSent.WaitOne(10000);
                return new Response(Id) { OK = true, Description = string.Format("{0} archivo(s), {1} línea(s)", files.Length, lines), Data = result.GetXml() };
            }
            catch (Exception ex)
            {
                return new Response(Id) { OK = false, Description = ex.Message };
            }
            finally
            {
                client.Disconnect();
            }
        }
    }
}
