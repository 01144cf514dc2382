using LORVAVEX.EVRERA.BusinessLayer;
using ServerZeroCore.EntityObjects;
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Text;
using System.Web;

namespace ServerZeroCore.BusinessLayer
{
    public class CLS_PushNotifications
    {
        /// <summary>
        /// Envía una notificación push a una lista de usuarios específicos.
        /// Documentación: https://framework.onesignal.com/docs/targeting-by-tag
        /// Documentación: https://framework.onesignal.com/docs/sending-to-specific-users
        /// Documentación: https://framework.onesignal.com/docs/creating-notifications
        /// Documentación: https://framework.onesignal.com/docs/web-push-payload-content
        /// </summary>
        /// <param name="PushNotifInfo">Información del Push Notification.</param>
        /// <returns>Si la notificación se creó con éxito.</returns>
        public static bool SendPushNotification(PushNotificationInfo PushNotifInfo)
        {
            // Builds the OneSignal create-notification request by hand and returns true only when
            // the response body has no "errors" text; any other outcome throws.
            HttpWebRequest request = WebRequest.Create(Properties.Settings.Default.PushNotificationsUrl) as HttpWebRequest;
            request.KeepAlive = true;
            request.Method = "POST";
            request.ContentType = "application/json; charset=utf-8";
            // OneSignal expects the REST API key after the "Basic" scheme; Authorization is sent
            // exactly as given.
            request.Headers.Add("Authorization", string.Format("Basic {0}", PushNotifInfo.Authorization));
            StringBuilder jsonsend = new StringBuilder();
            jsonsend.AppendLine("{");
            jsonsend.AppendFormat("\"app_id\": \"{0}\", {1}", PushNotifInfo.App_Id, Environment.NewLine);
            // The data object is inserted raw, not quoted, so GetData must return a complete JSON
            // object.
            jsonsend.AppendFormat("\"data\": {0}, {1}", GetData(PushNotifInfo.DataInfo), Environment.NewLine);
            jsonsend.AppendFormat("\"content_available\": true, {0}", Environment.NewLine);
            // No comma follows contents, so each optional block below starts with its own leading
            // comma to keep the JSON valid whichever of them is present.
            jsonsend.AppendFormat("\"contents\": {0} ", GetContents(PushNotifInfo.Message));
            if (PushNotifInfo.UsersTokens != null && PushNotifInfo.UsersTokens.Count > 0)
            {
                // Player ids and filters are added independently; when both are empty the request
                // carries no audience at all.
                jsonsend.AppendFormat(",{1}\"include_player_ids\": [{0}] {1}", GetUsersTokens(PushNotifInfo.UsersTokens), Environment.NewLine);
            }
            if (PushNotifInfo.Filters != null && PushNotifInfo.Filters.Count > 0)
            {
                // The filter array opens with a newline and relies on GetFilters to supply the
                // items already comma-separated.
                jsonsend.AppendFormat(",{1}\"filters\": [{1}{0}] {1}", GetFilters(PushNotifInfo.Filters), Environment.NewLine);
            }
            jsonsend.AppendLine("}");
            byte[] byteArray = System.Text.Encoding.UTF8.GetBytes(jsonsend.ToString());
            string responseContent = null;
            using (Stream writer = request.GetRequestStream())
            {
                writer.Write(byteArray, 0, byteArray.Length);
            }
            using (HttpWebResponse response = request.GetResponse() as HttpWebResponse)
            {
                using (StreamReader reader = new StreamReader(response.GetResponseStream()))
                {
                    responseContent = reader.ReadToEnd();
                }
            }
            // A non-2xx status makes GetResponse throw a WebException before this check, so this
            // only catches error bodies returned with a success status.
            if (responseContent.Contains("errors"))
            {
                throw new Exception(responseContent);
            }
            return true;
        }

        /// <summary>
        /// Obtiene los datos en formato json de la notificación push.
        /// </summary>
        /// <param name="DataInfo">Información del Push Notification.</param>
        /// <returns>Datos en formato json.</returns>
        public static string GetData(PushNotificationDataInfo DataInfo)
        {
            StringBuilder jsonTasks = new StringBuilder();
            // Tasks must not be null; an empty list yields "procesos": [].
            foreach (CLS_Bitacora_Info task in DataInfo.Tasks)
            {
                // The comma goes before every object except the first, tested by whether anything
                // has been written yet.
                if (!String.IsNullOrWhiteSpace(jsonTasks.ToString()))
                {
                    jsonTasks.Append(",");
                }
                jsonTasks.AppendLine("{");
                jsonTasks.AppendFormat("\"claveProgramacion\": \"{0}\",{1}", task.ScheduledTaskKey, Environment.NewLine);
                jsonTasks.AppendFormat("\"tarea\": \"{0}\",{1}", task.TaskKey, Environment.NewLine);
                jsonTasks.AppendFormat("\"nombre\": \"{0}\",{1}", task.TaskType, Environment.NewLine);
                jsonTasks.AppendFormat("\"descripcion\": \"{0}\",{1}", HttpUtility.JavaScriptStringEncode(task.Description), Environment.NewLine);
                jsonTasks.AppendFormat("\"periodicidad\": \"{0}\",{1}", task.Periodicity, Environment.NewLine);
                // ToString() uses the current culture, so the date format depends on the server's
                // regional settings.
                jsonTasks.AppendFormat("\"ultimaVerificacion\": \"{0}\",{1}", task.ExecutionDate.ToString(), Environment.NewLine);
                jsonTasks.AppendFormat("\"estatus\": \"{0}\",{1}", task.Status, Environment.NewLine);
                jsonTasks.AppendFormat("\"modoEjecucion\": \"{0}\",{1}", task.ExecutingMode, Environment.NewLine);
                jsonTasks.AppendFormat("\"mensaje\": \"{0}\",{1}", HttpUtility.JavaScriptStringEncode(task.Message), Environment.NewLine);
                // bool.ToString() gives "True"/"False"; lowering it yields the JSON literals
                // true/false.
                jsonTasks.AppendFormat("\"tareaCorrecta\": {0} {1}", task.Success.ToString().ToLower(), Environment.NewLine);
                jsonTasks.AppendLine("}");
            }

            StringBuilder json = new StringBuilder();
            json.AppendLine("{");
            json.AppendFormat("\"titulo\": \"{0}\",{1}", HttpUtility.JavaScriptStringEncode(DataInfo.Title), Environment.NewLine);
            json.AppendFormat("\"descripcion\": \"{0}\",{1}", HttpUtility.JavaScriptStringEncode(DataInfo.Description), Environment.NewLine);
            json.AppendFormat("\"fechaNotificacion\": \"{0}\",{1}", DataInfo.NotificationDate.ToString(), Environment.NewLine);
            json.AppendFormat("\"prioridad\": \"{0}\",{1}", DataInfo.Priority, Environment.NewLine);
            json.AppendFormat("\"procesos\": [{0}]{1}", jsonTasks.ToString(), Environment.NewLine);
            json.AppendLine("}");

            return json.ToString();
        }

        /// <summary>
        /// Obtiene la cadena json con los tokens de los dispositivos a los que se les enviará la notificación push.
        /// </summary>
        /// <param name="Tokens">Lista de tokens que recibirán la notificación.</param>
        /// <returns>Lista de tokens en formato json.</returns>
        public static string GetUsersTokens(List<string> Tokens)
        {
            // Throws on an empty list, although SendPushNotification already skips the call in
            // that case.
            if (Tokens == null || Tokens.Count <= 0)
            {
                throw new Exception("No hay receptores definidos.");
            }

            StringBuilder tokens = new StringBuilder();
            foreach (string token in Tokens)
            {
                if (!String.IsNullOrWhiteSpace(tokens.ToString()))
                {
                    tokens.Append(",");
                }
                // Each token is quoted, e.g. ["a","b"] comes out as "a","b" to be placed inside
                // the brackets.
                tokens.AppendFormat("\"{0}\"", token);
            }
            return tokens.ToString();
        }

        /// <summary>
        /// Obtiene la configuración del mensaje a ser enviado, de manera que puede ser mostrado en varios idiomas.
        /// </summary>
        /// <param name="message">Mensaje a ser enviado al usuario.</param>
        /// <returns>Configuración del mensaje a ser enviado.</returns>
        public static string GetContents(string message)
        {
            // The same text is sent under both "en" and "es", so the device shows it whatever its
            // language.
            StringBuilder contents = new StringBuilder();
            contents.AppendLine("{");
            contents.AppendFormat("\"en\": \"{0}\", {1}", HttpUtility.JavaScriptStringEncode(message), Environment.NewLine);
            contents.AppendFormat("\"es\": \"{0}\"{1}", HttpUtility.JavaScriptStringEncode(message), Environment.NewLine);
            contents.AppendLine("}");
            return contents.ToString();
        }

        /// <summary>
        /// Obtiene los filtros para el envío de las notificaciones push.  Los filtros definen a quienes se dirige el mensaje.
        /// Ejm.  Aleatorio: [{"field":"random_number", "relation": ">", "value": 6}]
        ///       operatorAnd: [{"field":"tag", "key":"level", "relation":"=", "value":"10"}, {"operator": "AND"}, {"field": "amount_spent", "relation": ">", "value": "0"}]
        /// </summary>
        /// <param name="Filters">Lista de filtros.</param>
        /// <returns>Cadena json con la estructura de los filtros.</returns>
        public static string GetFilters(List<FilterInfo> Filters)
        {
            StringBuilder jsonFilters = new StringBuilder();
            foreach (FilterInfo filter in Filters)
            {
                if (!String.IsNullOrWhiteSpace(jsonFilters.ToString()))
                {
                    jsonFilters.Append(",{");
                    // ToUpper throws if Operator is null on any filter after the first.
                    jsonFilters.AppendFormat("\"operator\": \"{0}\"", filter.Operator.ToUpper());
                    jsonFilters.AppendFormat("{0}, {1}", "}", Environment.NewLine);
                }
                StringBuilder jsonFilter = new StringBuilder();
                jsonFilter.AppendLine("{");
                jsonFilter.AppendFormat("\"field\": \"{0}\", {1}", filter.Field, Environment.NewLine);
                // "key" is always emitted, as "" when Key is null, even for fields such as
                // random_number that take no key.
                jsonFilter.AppendFormat("\"key\": \"{0}\", {1}", filter.Key, Environment.NewLine);
                jsonFilter.AppendFormat("\"relation\": \"{0}\", {1}", filter.Relation, Environment.NewLine);
                // Value is always sent as a string, so numeric comparisons receive e.g. "6" rather
                // than 6.
                jsonFilter.AppendFormat("\"value\": \"{0}\" {1}", filter.Value, Environment.NewLine);
                jsonFilter.AppendLine("}");
                jsonFilters.Append(jsonFilter);
            }
            return jsonFilters.ToString();
        }

        /// <summary>
        /// Encuentra la configuración de los filtros para el envío de las notificacines push que sean dirigidas solo para un usuario específico y que correspondan al proyecto enviado.
        /// </summary>
        /// <param name="projectId">Id del proyecto.</param>
        /// <param name="user">Usuario.</param>
        /// <returns>Lista de filtros.</returns>
        public static List<FilterInfo> GetProjectUserFilter(int projectId, string user)
        {
            // Both filters must match: project tag equals projectId AND user tag equals user.
            return new List<FilterInfo>()
            {
                new FilterInfo() { Field = "tag", Key = "project", Relation = "=", Value = Convert.ToString(projectId) },
                new FilterInfo("AND") { Field = "tag", Key = "user", Relation = "=", Value = user }
            };
        }

        /// <summary>
        /// Encuentra la configuración de los filtros para el envío de las notificaciones push que sean dirigidas a una prioridad específica y que correspondan al proyecto enviado.
        /// </summary>
        /// <param name="projectId">Id del proyecto.</param>
        /// <param name="Priority">Prioridad.</param>
        /// <returns>Lista de filtros.</returns>
        public static List<FilterInfo> GetProjectPriorityFilter(int projectId, int Priority)
        {
            // Both filters must match: project tag equals projectId AND priority tag equals
            // Priority.
            return new List<FilterInfo>()
            {
                new FilterInfo() { Field = "tag", Key = "project", Relation = "=", Value = Convert.ToString(projectId) },
                new FilterInfo("AND") { Field = "tag", Key = "priority", Relation = "=", Value = Convert.ToString(Priority) }
            };
        }
    
        /// <summary>
        /// Contiene la información de un Push Notification.
        /// </summary>
        public class PushNotificationInfo
        {
            public string Authorization { get; set; }
            public string App_Id { get; set; }
            public string Message { get; set; }
            public PushNotificationDataInfo DataInfo { get; set; }
            public List<string> UsersTokens { get; set; }
            public List<FilterInfo> Filters { get; set; }

            public PushNotificationInfo()
            {

            }
        }

        /// <summary>
        /// Contiene la información de un filtro.
        /// </summary>
        public class FilterInfo
        {
            public FilterInfo()
            {
                // The default constructor sets "AND" so that filters joined with no explicit
                // operator are ANDed.
                Operator = "AND";
            }

            public FilterInfo(string Operator)
            {
                this.Operator = Operator;
            }

            public string Operator { get; set; }
            public string Field { get; set; }
            public string Key { get; set; }
            public string Relation { get; set; }
            public string Value { get; set; }
        }

        /// <summary>
        /// Contiene la información del Push Notification.
        /// </summary>
        public class PushNotificationDataInfo
        {
            public string Title { get; set; }
            public string Description { get; set; }
            public DateTime NotificationDate { get; set; }
            public string Priority { get; set; }
            public List<CLS_Bitacora_Info> Tasks { get; set; }
        }
    }
}
