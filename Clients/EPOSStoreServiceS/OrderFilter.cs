namespace EPOSStoreServiceS
{
    /// <summary>
    /// Which orders GetOrders returns. Its only caller sends it as new, which asks for every order.
    /// </summary>
    public class OrderFilter
    {
    }
}
