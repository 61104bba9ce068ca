namespace Clients
{
    /// <summary>
    /// Makes a client usable again: a client whose channel failed is replaced by a new one to the
    /// same address with the same credentials; a new client is opened.
    /// </summary>
    public static class ClientUtility
    {
        public static void Refresh(ref CorpSClient client)
        {
            if (client.State == ServiceClient.ChannelState.Faulted)
                client = new CorpSClient(client.IP, client.Port, client.Credentials);
            client.Open();
        }

        public static void Refresh(ref StoreSClient client)
        {
            if (client.State == ServiceClient.ChannelState.Faulted)
                client = new StoreSClient(client.IP, client.Port, client.Credentials);
            client.Open();
        }
    }
}
