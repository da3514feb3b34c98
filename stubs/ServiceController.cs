// Stand-in for the Windows service manager (System.ServiceProcess.ServiceController), whose Mono
// version throws NotImplementedException on Linux. Only what the launcher (part 002) calls. The
// services are kept in a plain state file, one "name|display name|status" line each, whose path the
// SERVICES_STATE environment variable gives; Start and Stop write the new status to it, and refuse
// a service that already has it.
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;

namespace System.ServiceProcess
{
    public enum ServiceControllerStatus
    {
        Stopped = 1,
        StartPending = 2,
        StopPending = 3,
        Running = 4,
        ContinuePending = 5,
        PausePending = 6,
        Paused = 7
    }

    public class ServiceController
    {
        private ServiceController(string[] line)
        {
            ServiceName = line[0];
            DisplayName = line[1];
            Status = (ServiceControllerStatus)Enum.Parse(typeof(ServiceControllerStatus), line[2]);
        }

        public string ServiceName { get; }
        public string DisplayName { get; }
        public ServiceControllerStatus Status { get; private set; }

        public static ServiceController[] GetServices()
        {
            return Read().Select(line => new ServiceController(line)).ToArray();
        }

        /// <summary>Reads the status again from the state file.</summary>
        public void Refresh()
        {
            Status = new ServiceController(Find(Read())).Status;
        }

        public void Start()
        {
            Write(ServiceControllerStatus.Running, "Cannot start service " + ServiceName + " on computer '.'.");
        }

        public void Stop()
        {
            Write(ServiceControllerStatus.Stopped, "Cannot stop " + ServiceName + " service on computer '.'.");
        }

        public void WaitForStatus(ServiceControllerStatus desiredStatus, TimeSpan timeout)
        {
            DateTime end = DateTime.Now + timeout;
            for (Refresh(); Status != desiredStatus; Refresh())
            {
                if (DateTime.Now > end)
                    throw new TimeoutException("Time out has expired and the operation has not been completed.");
                Thread.Sleep(100);
            }
        }

        /// <summary>Writes the new status; a service already in it is refused, as Windows does.</summary>
        private void Write(ServiceControllerStatus status, string refused)
        {
            List<string[]> lines = Read();
            string[] service = Find(lines);
            if (service[2] == status.ToString())
                throw new InvalidOperationException(refused);
            service[2] = status.ToString();
            File.WriteAllLines(Environment.GetEnvironmentVariable("SERVICES_STATE"), lines.Select(line => string.Join("|", line)));
        }

        /// <summary>This service's line; an unknown service fails as the real one does.</summary>
        private string[] Find(List<string[]> lines)
        {
            string[] found = lines.FirstOrDefault(line => line[0] == ServiceName);
            if (found == null)
                throw new InvalidOperationException("Service " + ServiceName + " was not found on computer '.'.");
            return found;
        }

        private static List<string[]> Read()
        {
            string path = Environment.GetEnvironmentVariable("SERVICES_STATE");
            if (path == null || !File.Exists(path))
                return new List<string[]>();
            return File.ReadAllLines(path).Where(line => line.Contains("|")).Select(line => line.Split('|')).ToList();
        }
    }
}
