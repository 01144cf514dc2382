using LORVAVEX.EVRERA.BusinessLayer;
using ServerZeroCore.StatisticalService;
using ServerZeroCore.Global;
using ServerZeroCore.EntityObjects;
using System;
using System.ServiceModel;

namespace ServerZeroCore.BusinessLayer
{
    public class CLS_StatisticalService
    {
        private const string contract_name = "StatisticalService.IService";
        public ClientCredentials Credentials { get; private set; } = new ClientCredentials();

        public class ClientCredentials{ 
            public string Username { get; set; }
            public string Password { get; set; }
        }

        public CLS_StatisticalService(string username, string password)
        {
            Credentials.Username = username;
            Credentials.Password = password;
        }

        /// <summary>
        /// Submit a check result to the statistical service. The user provided must have the necessary permissions.
        /// </summary>
        /// <param name="check_info">The check information to send.</param>
        /// <returns>Returns the value returned by the statistical service.</returns>
        public int SubmitCheck(CLS_ProductCheck_Info check_info)
        {
            try
            {
                int ret;
                // A new WCF client is built for every call and closed in finally, so no channel is
                // kept between calls.
                CLS_SupportServiceModel serviceModel = new CLS_SupportServiceModel(contract_name);
                ServiceClient client = new ServiceClient(serviceModel.WSHttpBinding_, serviceModel.EndpointAddress_);
                try
                {
                    client.ClientCredentials.UserName.UserName = Credentials.Username;
                    client.ClientCredentials.UserName.Password = Credentials.Password;
                    ret = client.SubmitCheck(check_info);
                }
                finally
                {
                    // Only an opened channel is closed; a faulted client would throw from Close
                    // and hide the original error.
                    if (client.State == CommunicationState.Opened)
                    {
                        client.Close();
                    }
                }
                return ret;
            }
            catch (Exception e)
            {
                // Wrapping keeps only the message, so the original exception type and stack are
                // lost to callers.
                throw new Exception("SubmitCheck: " + e.Message);
            }
        }

        /// <summary>
        /// Gets the last verification date of a product from the statistical service. The user provided must have the necessary permissions.
        /// </summary>
        /// <param name="product_name">The name of the product.</param>
        /// <param name="hash">The hash of the product.</param>
        /// <returns>Returns the last verification date of the product or DateTime.MinValue if it has been never checked.</returns>
        public DateTime GetLastProductVerification(string product_name, string hash)
        {
            try
            {
                DateTime ret;
                CLS_SupportServiceModel serviceModel = new CLS_SupportServiceModel(contract_name);
                ServiceClient client = new ServiceClient(serviceModel.WSHttpBinding_, serviceModel.EndpointAddress_);
                try
                {
                    client.ClientCredentials.UserName.UserName = Credentials.Username;
                    client.ClientCredentials.UserName.Password = Credentials.Password;
                    // Returns DateTime.MinValue when the product was never checked, so callers
                    // must test for it instead of null.
                    ret = client.GetLastProductVerification(product_name, hash);
                }
                finally
                {
                    if (client.State == CommunicationState.Opened)
                    {
                        client.Close();
                    }
                }
                return ret;
            }
            catch (Exception e)
            {
                throw new Exception("GetLastProductVerification: " + e.Message);
            }
        }
    }
}
