/*
 * Pairs a client Request with its Response. Assigning request also copies the request's Id into
 * requestId, keeping the two in step.
 */
using static LORVAVEX.EVRERA.BusinessLayer.CLS_ServerZeroClient;

namespace ServerZeroCore.EntityObjects
{
    public class CLS_StoredRequest_Info
    {
        public string requestId {get;set;}
        private Request m_request;
        public Request request {
            get => m_request;
            set
            {
                // Reads value.Id before storing, so assigning null throws here and neither field
                // changes.
                requestId=value.Id;
                m_request = value;
            }
        }
        public Response response { get; set; }
    }
}
