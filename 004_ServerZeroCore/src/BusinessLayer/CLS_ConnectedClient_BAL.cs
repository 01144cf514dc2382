/*
 * Keeps the socket server's connections in one in-memory list. Every member locks that list before
 * touching it, so adding, removing, looking up and closing all connections take turns. Lookups
 * hand out copies rather than the list itself.
 */
using LORVAVEX.EVRERA.TcpSocket;
using ServerZeroCore.EntityObjects;
using System;
using System.Collections.Generic;
using System.Linq;

namespace ServerZeroCore.BusinessLayer
{
    /// <summary>
    /// The connections of the socket server; safe to use from several threads.
    /// </summary>
    public class CLS_ConnectedClient_BAL
    {
        /// <summary>
        /// The list is also the lock object, and it is readonly, so it is never swapped for another
        /// list that some threads would lock instead.
        /// </summary>
        private readonly List<CLS_ConnectedClient> Clients = new List<CLS_ConnectedClient>();

        public void ClientAdd(CLS_ConnectedClient Client)
        {
            lock (Clients) Clients.Add(Client);
        }

        public void ClientRemove(string SocketId)
        {
            // Removes every entry with that SocketId, so duplicate entries go together; an unknown
            // id removes nothing.
            lock (Clients) Clients.RemoveAll(x => x.SocketId == SocketId);
        }

        /// <summary>
        /// The latest connection registered with this Id (and this alias, unless ClientAlias is blank), or null.
        /// </summary>
        public CLS_ConnectedClient FindClient(string ClientId, string ClientAlias)
        {
            // LastOrDefault gives the most recently added match. The alias test trims both sides
            // and ignores case, and a client whose Alias is null matches only when ClientAlias is
            // blank.
            lock (Clients)
                return Clients.LastOrDefault(x => string.Equals(x.Id, ClientId, StringComparison.OrdinalIgnoreCase)
                    && (string.IsNullOrWhiteSpace(ClientAlias) || string.Equals(x.Alias?.Trim(), ClientAlias.Trim(), StringComparison.OrdinalIgnoreCase)));
        }

        public bool ThereAreClientsConnected()
        {
            lock (Clients) return Clients.Count > 0;
        }

        public List<CLS_Client_Info> GetConnectedClients()
        {
            lock (Clients) return Clients.Select(x => (CLS_Client_Info)(CLS_ConnectedClient_Info)x).ToList();
        }

        public void DisconnectAllClients()
        {
            lock (Clients)
            {
                foreach (var client in Clients)
                {
                    // Each close is tried on its own, so one socket that throws stops neither the
                    // other closes nor the Clear.
                    try { client.ClientSocket?.Close(); } catch { }
                }
                Clients.Clear();
            }
        }
    }
}
