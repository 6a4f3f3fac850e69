using System.Net;
using System.Text;

namespace RESTfulLib
{
    /// <summary>
    /// HTTP access to a REST service below one base address.
    /// </summary>
    public class RestUtil
    {
        private readonly string baseAddress;

        public RestUtil(string baseAddress)
        {
            this.baseAddress = baseAddress;
        }

        /// <summary>
        /// GETs base address plus path and returns the body; throws a WebException when the
        /// request fails.
        /// </summary>
        public string GETJson(string path)
        {
            using (WebClient client = new WebClient())
            {
                client.Encoding = Encoding.UTF8;
                client.Headers[HttpRequestHeader.Accept] = "application/json";
                return client.DownloadString(baseAddress + path);
            }
        }
    }
}
