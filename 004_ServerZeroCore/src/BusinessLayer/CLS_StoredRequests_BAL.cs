using ServerZeroCore.EntityObjects;
using System;
using System.Collections.Generic;

namespace ServerZeroCore.BusinessLayer
{
    internal class CLS_StoredRequests_BAL
    {
        /// <summary>
        /// The list is also the lock object, so it must not be reassigned while other threads may
        /// be locking on it.
        /// </summary>
        private List<CLS_StoredRequest_Info> StoredRequests = new List<CLS_StoredRequest_Info>();

        /// <summary>
        /// Cree un nueva solicutd en la coleccion de solicitudes al servicio de comunicaciones.
        /// </summary>
        /// <param name="StoredRequestInfo">Solicutd en la conexion con el servicio de Comunciaciones.</param>
        public void StoredRequestAdd(CLS_StoredRequest_Info StoredRequestInfo)
        {
            lock (StoredRequests)
            {
                // The list is never nulled in this class, so this branch does not run unless the
                // field is cleared elsewhere.
                if (StoredRequests == null)
                {
                    StoredRequests = new List<CLS_StoredRequest_Info>();
                }
                StoredRequests.Add(StoredRequestInfo);
            }
        }

        /// <summary>
        /// Elimina una solcitud en la coleccion de solicitudes al servicio de comunicaciones.
        /// </summary> 
        /// <param name="storedRequestInfo">Respuesta de Información a leer.</param> 
        public void StoredRequestRemove(CLS_StoredRequest_Info storedRequestInfo)
        {
            lock (StoredRequests)
            {
                if (StoredRequests != null && StoredRequests.Count > 0 && StoredRequests.Contains(storedRequestInfo))
                {
                    StoredRequests.Remove(storedRequestInfo);
                }
            }
        }

        /// <summary>
        /// Elimina una solcitud en la coleccion de solicitudes al servicio de comunicaciones.
        /// </summary> 
        /// <param name="RequestId">Identificador de la solicitud.</param>
        public void StoredRequestRemove(string RequestId)
        {
            lock (StoredRequests)
            {
                if (StoredRequests != null && StoredRequests.Count > 0)
                {
                    // Only the first entry with a matching non-blank request Id is removed; any
                    // duplicates remain.
                    CLS_StoredRequest_Info responseInfo = StoredRequests.Find(x => x.request != null && !String.IsNullOrWhiteSpace(x.request.Id) && x.request.Id == RequestId);
                    if (responseInfo != null)
                    {
                        StoredRequests.Remove(responseInfo);
                    }
                }
            }
        }

        /// <summary> 
        /// Encunetra una solicitud.
        /// </summary> 
        /// <param name="RequestId">Identificador de la solicitud.</param>
        public CLS_StoredRequest_Info FindStoredRequestInfo(string RequestId)
        {
            lock (StoredRequests)
            {
                if (StoredRequests != null && StoredRequests.Count > 0)
                {
                    // Blank or null RequestId never matches, because entries with a blank Id are
                    // skipped.
                    return StoredRequests.Find(x => x.request != null && !String.IsNullOrWhiteSpace(x.request.Id) && x.request.Id == RequestId);
                }
            }
            return null;
        }
    }
}
