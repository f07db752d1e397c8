namespace GallaLia
{
    /// <summary>
    /// Contains all of the required information to make a request
    /// </summary>
    public class NetworkInfo
    {
        public string baseUrl { get; set; }
        public string userName { get; set; }
        public string userPassword { get; set; }
        public string partnerId { get; set; }
        public Proxy proxyInfo { get; set; }
        public string securityToken { get; set; }
    }

    /// <summary>
    /// Contains the information required to connect to a proxy
    /// </summary>
    public class Proxy
    {
        public string address { get; set; }
        public int portNumber { get; set; }
        public string userName { get; set; }
        public string userPassword { get; set; }
    }
}
