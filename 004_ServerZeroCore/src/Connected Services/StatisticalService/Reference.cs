/*
 * Declares a WCF client for a statistics service: a data contract carrying one product check, a
 * service contract with two operations, and a ClientBase proxy whose methods pass each call
 * straight to its channel.
 */
using System;
using System.Runtime.Serialization;
using System.ServiceModel;
using System.ServiceModel.Channels;

namespace ServerZeroCore.StatisticalService
{
    /// <summary>
    /// Product check sent to the statistics service.
    /// </summary>
    [DataContract]
    public class CLS_ProductCheck_Info
    {
        /// <summary>
        /// Each DataMember uses its property name on the wire, so renaming a property changes the
        /// contract the service sees.
        /// </summary>
        [DataMember] public string Hash { get; set; }
        [DataMember] public string Producto { get; set; }
        [DataMember] public string LicenciaMinetra { get; set; }
        [DataMember] public string LicenciaProducto { get; set; }
        [DataMember] public DateTime FechaVerificacion { get; set; }
        [DataMember] public string Referencia { get; set; }
    }

    [ServiceContract(ConfigurationName = "StatisticalService.IService")]
    public interface IService
    {
        [OperationContract]
        int SubmitCheck(CLS_ProductCheck_Info check_info);

        /// <summary>
        /// DateTime.MinValue when the product was never checked.
        /// </summary>
        [OperationContract]
        DateTime GetLastProductVerification(string product_name, string hash);
    }

    public class ServiceClient : ClientBase<IService>, IService
    {
        /// <summary>
        /// The only constructor takes the binding and the address, so callers build both in code.
        /// </summary>
        public ServiceClient(Binding binding, EndpointAddress remoteAddress) : base(binding, remoteAddress) { }

        public int SubmitCheck(CLS_ProductCheck_Info check_info) => Channel.SubmitCheck(check_info);

        public DateTime GetLastProductVerification(string product_name, string hash) => Channel.GetLastProductVerification(product_name, hash);
    }
}
