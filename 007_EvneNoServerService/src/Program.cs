/*
 * Entry point that runs a single MainService through the Service Control Manager and disposes it
 * once Run returns.
 */
using System.ServiceProcess;

namespace EvneNo.ServerService
{
    static class Program
    {
        #region Methods

        static void Main()
        {
            using (var service = new MainService())
                ServiceBase.Run(service);
        }

        #endregion Methods
    }
}
