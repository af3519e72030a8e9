// Stand-in for System.ServiceProcess.ServiceController: starts and stops a service that
// ServiceStore records, and waits for its state.
using System;
using System.Threading;

namespace ServiceRegistry
{
    public enum ServiceControllerStatus { Stopped = 1, StartPending = 2, StopPending = 3, Running = 4 }

    public class ServiceController
    {
        private readonly string m_name;

        public ServiceController(string name) { m_name = name; }

        /// <summary>Throws when the service does not exist or already runs.</summary>
        public void Start() { ServiceStore.Start(m_name); }

        /// <summary>Throws when the service does not run.</summary>
        public void Stop()
        {
            if (!ServiceStore.Stop(m_name)) throw new InvalidOperationException("Service " + m_name + " is not running.");
        }

        public void WaitForStatus(ServiceControllerStatus status, TimeSpan timeout)
        {
            DateTime end = DateTime.UtcNow + timeout;
            while (true)
            {
                ServiceRecord service = ServiceStore.Find(m_name);
                if (service == null) throw new InvalidOperationException("Service " + m_name + " was not found.");
                if (ServiceStore.State(service) == (int)status) return;
                if (DateTime.UtcNow >= end) throw new TimeoutException("Service " + m_name + " did not reach " + status);
                Thread.Sleep(250);
            }
        }
    }
}
