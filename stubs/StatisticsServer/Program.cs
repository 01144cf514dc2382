// Stand-in for the statistics WCF service (contract "IService" at http://tempuri.org/) that ServerZeroCore's
// CLS_StatisticalService calls through LORVAVEX.EVRERA's CLS_SupportServiceModel (WSHttpBinding without security
// over http). It keeps each submitted check as a line of <dataFolder>/checks.txt and answers the last
// verification date of a product and hash from that file.
// Usage: mono StatisticsServer.exe <port> <dataFolder>   (listens on http://127.0.0.1:<port>/StatisticalService/Service.svc)
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.Serialization;
using System.ServiceModel;

namespace StatisticsServer
{
    [DataContract(Namespace = "http://schemas.datacontract.org/2004/07/ServerZeroCore.StatisticalService")]
    public class CLS_ProductCheck_Info
    {
        [DataMember] public string Hash { get; set; }
        [DataMember] public string Producto { get; set; }
        [DataMember] public string LicenciaMinetra { get; set; }
        [DataMember] public string LicenciaProducto { get; set; }
        [DataMember] public DateTime FechaVerificacion { get; set; }
        [DataMember] public string Referencia { get; set; }
    }

    [ServiceContract]
    public interface IService
    {
        [OperationContract]
        int SubmitCheck(CLS_ProductCheck_Info check_info);

        [OperationContract]
        DateTime GetLastProductVerification(string product_name, string hash);
    }

    [ServiceBehavior(InstanceContextMode = InstanceContextMode.Single, ConcurrencyMode = ConcurrencyMode.Single)]
    public class Service : IService
    {
        private readonly string ChecksFile;

        public Service(string dataFolder)
        {
            Directory.CreateDirectory(dataFolder);
            ChecksFile = Path.Combine(dataFolder, "checks.txt");
        }

        /// <summary>
        /// Keeps the check (product, hash, date, computer) and returns how many checks that product and hash have.
        /// </summary>
        public int SubmitCheck(CLS_ProductCheck_Info check_info)
        {
            if (check_info == null || string.IsNullOrWhiteSpace(check_info.Producto) || string.IsNullOrWhiteSpace(check_info.Hash))
                throw new FaultException("Se requieren el producto y el hash.");
            File.AppendAllText(ChecksFile, string.Join("\t", check_info.Producto, check_info.Hash,
                check_info.FechaVerificacion.ToString("o", CultureInfo.InvariantCulture), check_info.Referencia) + Environment.NewLine);
            return Checks(check_info.Producto, check_info.Hash).Count();
        }

        /// <summary>
        /// The latest date submitted for the product and hash, or DateTime.MinValue when there is none.
        /// </summary>
        public DateTime GetLastProductVerification(string product_name, string hash) =>
            Checks(product_name, hash).DefaultIfEmpty(DateTime.MinValue).Max();

        private System.Collections.Generic.IEnumerable<DateTime> Checks(string product, string hash) =>
            (File.Exists(ChecksFile) ? File.ReadAllLines(ChecksFile) : new string[0])
                .Select(x => x.Split('\t'))
                .Where(x => x.Length >= 3 && x[0] == product && x[1] == hash)
                .Select(x => DateTime.Parse(x[2], CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind));
    }

    static class Program
    {
        static void Main(string[] args)
        {
            var address = new Uri($"http://127.0.0.1:{args[0]}/StatisticalService/Service.svc");
            using (var host = new ServiceHost(new Service(args[1])))
            {
                host.AddServiceEndpoint(typeof(IService), new WSHttpBinding(SecurityMode.None), address);
                host.Open();
                Console.WriteLine("Statistics stand-in listening on " + address);
                // Runs until it is stopped (Ctrl+C or a signal).
                System.Threading.Thread.Sleep(System.Threading.Timeout.Infinite);
            }
        }
    }
}
