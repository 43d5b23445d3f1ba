/*
 * Reports whether any network connection is available, using the .NET network interface API.
 */
using System.Net.NetworkInformation;

namespace GenialSiS
{
    internal static class ConnectionState
    {
        /// <summary>Whether a network is up.</summary>
        public static bool ConnessioneInternet()
        {
            return NetworkInterface.GetIsNetworkAvailable();
        }
    }
}
