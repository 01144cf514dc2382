namespace ServerZeroCore.EntityObjects
{
    /// <summary>
    /// An application connected to the socket server, as sent to the window.
    /// </summary>
    public class CLS_Client_Info
    {
        public string Id { get; set; }
        public string Module { get; set; }
        public string Name { get; set; }
        public string Description { get; set; }
        public string Alias { get; set; }
        public string EndPoint { get; set; }
    }
}
