using LORVAVEX.EVRERA.TcpSocket;

namespace ServerZeroCore.EntityObjects
{
    /// <summary>
    /// A connection of the socket server seen as data (what a caller that only tests for a client gets).
    /// </summary>
    public class CLS_ConnectedClient_Info : CLS_Client_Info
    {
        public string SocketId { get; set; }

        public static implicit operator CLS_ConnectedClient_Info(CLS_ConnectedClient Client) => Client == null ? null : new CLS_ConnectedClient_Info
        {
            Id = Client.Id,
            Module = Client.Module,
            Name = Client.Name,
            Description = Client.Description,
            Alias = Client.Alias,
            EndPoint = Client.ClientSocket?.RemoteEndPoint?.ToString(),
            SocketId = Client.SocketId
        };
    }
}
