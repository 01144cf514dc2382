using LORVAVEX.EVRERA.BusinessLayer;
using ServerZeroCore.BusinessLayer;
using ServerZeroCore.BusinessLayer.Common;
using ServerZeroService;
using System;
using static LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient;

namespace ServerZeroTray
{
    /// <summary>
    /// Runs in the user's session and starts the programs of 'run application' tasks for the service:
    /// connects to the local service as the tray client and answers EXECUTE_PROCESS with the PID.
    /// </summary>
    static class Program
    {
        public const string TrayClientId = "6c959444-97b6-4ff5-aed1-c99302e9132e";

        static void Main()
        {
            var generalConfig = new CLS_Configuration_BAL().GetEntityGeneralConfig();
            var client = new CLS_ServerZeroClient(new Client_Info { Id = TrayClientId, Module = "ServerZero", Name = "ServerZeroTray", Description = "Bandeja de ServerZero", Monitorable = false });
            client.OnResquest += (sender, request) =>
            {
                if (request.ResquestType == eRequestType.EXECUTE_PROCESS)
                    sender.SendResponse(ExecuteProcess(request));
            };
            client.Connect("127.0.0.1", generalConfig?.ServicePort ?? 3578, 1000);

            StopSignal.Wait();
            client.Disconnect();
        }

        /// <summary>
        /// Starts the program of the request (CLS_ExcuteApp_Info) and answers its PID in Data.
        /// </summary>
        public static Response ExecuteProcess(Request request)
        {
            var response = new Response(request.Id);
            try
            {
                var app = CLS_Json.DeserializeObject(request.Data, typeof(CLS_ExcuteApp_Info)) as CLS_ExcuteApp_Info;
                if (app == null) throw new Exception("No se recibió la aplicación a ejecutar.");
                response.Data = CLS_ApplicationLauncher.Start(app.ApplicationPath, app.Params).Id.ToString();
                response.OK = true;
                response.Description = $"Aplicación iniciada: {app.ApplicationPath}";
            }
            catch (Exception ex)
            {
                response.OK = false;
                response.Description = ex.Message;
            }
            return response;
        }
    }
}
