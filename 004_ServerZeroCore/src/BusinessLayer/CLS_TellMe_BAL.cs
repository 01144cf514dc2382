using LORVAVEX.EVRERA.BusinessLayer;
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Net;
using static LORVAVEX.EVRERA.BusinessLayer.CLS_WebService.SOAP;

namespace ServerZeroCore.BusinessLayer
{
    public class CLS_TellMe_BAL
    {
        /// <summary>
        /// Gets the basic layout for notifications.
        /// </summary>
        /// <returns>
        /// Returns a DataTable with the basic structure for notifications.
        /// </returns>
        public static DataTable GetTableLayout()
        {
            // Ten generic string columns; the overload below fills only the first three.
            return new DataTable
            {
                Columns =
                {
                    "Campo1",
                    "Campo2",
                    "Campo3",
                    "Campo4",
                    "Campo5",
                    "Campo6",
                    "Campo7",
                    "Campo8",
                    "Campo9",
                    "Campo10"
                }
            };
        }

        /// <summary>
        /// Gets the basic layout for notifications with a given Id and Status.
        /// </summary>
        /// <param name="Id">The Id for the notification.</param>
        /// <param name="Status">The Status for the notification.</param>
        /// <returns>
        /// Returns a DataTable with the basic structure for notifications already loaded with the Id and the Status provided.
        /// </returns>
        public static DataTable GetTableLayout(string Id, string Status, string Description)
        {
            DataTable dtNotification = GetTableLayout();
            dtNotification.Rows.Add(new object[] { Id, Status, Description, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty, string.Empty });
            return dtNotification;
        }

        /// <summary>
        /// Invoca el metodo "ProcessNotificationByRequest" de un web-service para procesar la solicitud URL.
        /// </summary>
        /// <param name="URL">URL del web-service.</param>
        /// <param name="Request">Request de la petición.</param>
        /// <returns>Respuesta del web-service.</returns>
        public static string ProcessNotificationByRequest(string URL, string Request)
        {
            LORVAVEX.EVRERA.BusinessLayer.CLS_WebService.SOAP wsClient = new LORVAVEX.EVRERA.BusinessLayer.CLS_WebService.SOAP(URL);
            WsRequestInfo requestInfo = new WsRequestInfo();
            requestInfo.MethodName = "ProcessNotificationByRequest";
            requestInfo.HeaderName = "AuthSoapHd";
            requestInfo.HeaderParams = new Dictionary<string, string>();
            // These header credentials are fixed literal values passed to AuthSoapHd on every
            // call.
            requestInfo.HeaderParams.Add("UserName", "ENCRYPTED_USERNAME_PLACEHOLDER");
            requestInfo.HeaderParams.Add("Password", "ENCRYPTED_PASSWORD_PLACEHOLDER");
            requestInfo.Params = new Dictionary<string, string>();
            requestInfo.Params.Add("Request", Request);
            // Invoke takes the request by ref; MethodName is read again after the call to find the
            // result table.
            WsResponseInfo wsResponseInfo = wsClient.Invoke(ref requestInfo);
            if (wsResponseInfo.StatusCode != HttpStatusCode.OK)
            {
                if (wsResponseInfo.ResponseExceptionInfo != null)
                {
                    throw new Exception(wsResponseInfo.ResponseExceptionInfo.Message);
                }
                throw new Exception(wsResponseInfo.StatusCode.ToString());
            }
            DataTable dtResponse = null;
            using (DataSet dsData = new DataSet())
            {
                try
                {
                    using (StringReader sr = new StringReader(wsResponseInfo.ResponseString))
                    {
                        dsData.ReadXml(sr);
                    }
                    // The response is expected to contain a "ProcessNotificationByRequestResult"
                    // table with at least one row that has Description and OK columns.
                    string strResultName = requestInfo.MethodName + "Result";
                    if (dsData.Tables.Contains(strResultName) && dsData.Tables[strResultName].Rows.Count > 0)
                    {
                        dtResponse = dsData.Tables[strResultName];
                    }
                    else
                    {
                        // An empty message is enough here because the catch below replaces it with
                        // a generic one.
                        throw new Exception(string.Empty);
                    }
                }
                catch
                {
                    throw new Exception("No fue posible procesar la respuesta del servicio web");
                }
                string strMessage = dtResponse.Rows[0]["Description"].ToString();
                // The first row decides the result: OK false makes Description the exception text,
                // true makes it the return value.
                if (!Convert.ToBoolean(dtResponse.Rows[0]["OK"]))
                {
                    throw new Exception(strMessage);
                }
                return strMessage;
            }
        }
    }
}
