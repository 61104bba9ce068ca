namespace Clients
{
    /// <summary>
    /// Who a client signs in as: the user name and password go with every call; SC is the path of a
    /// client certificate file (PFX) and CertificatePassword its password, which the plain HTTP
    /// channel (ServiceClient) does not present.
    /// </summary>
    public class Credentials
    {
        public string UserName { get; private set; }
        public string Password { get; private set; }
        public string SC { get; private set; }
        public string CertificatePassword { get; private set; }

        public Credentials(string userName, string password, string sc, string certPassword)
        {
            UserName = userName;
            Password = password;
            SC = sc;
            CertificatePassword = certPassword;
        }
    }
}
