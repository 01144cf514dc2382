using ServerZeroCore.BusinessLayer;

namespace ServerZeroCore.Global
{
    /// <summary>
    /// The socket server and client of the running service, created by its host.
    /// </summary>
    public static class GeneralProperties
    {
        public static CLS_SocketServer SocketServer { get; set; }
        public static CLS_SocketClient SocketClient { get; set; }
    }
}
