/*
 * Answers operating-system questions from .NET. GetOSVersion maps the numbers in
 * Environment.OSVersion to a Windows name, and GetOSBits reads the OSArchitecture property of the
 * WMI Win32_OperatingSystem class. The service helpers look up, query and start Windows services
 * through ServiceController. The methods share no state and can be called in any order. GetOSBits,
 * IsServiceStarted and StartService turn failures into return values, while IsServiceInstalled
 * lets exceptions from ServiceController.GetServices propagate to the caller.
 */
using System;
using System.Linq;
using System.Management;
using System.ServiceProcess;

namespace Utilities
{
    public static class OS
    {
        //----------------------------------------------------------
        // Static class designed to help with operating system
        // level tasks such as determining the OS version from
        // within the .NET framework, and work with services.
        //----------------------------------------------------------
        //
        // Function to get the name of the OS version:
        //
        public static string GetOSVersion()
        {
            //
            // This function Will Return the name of the operating system.
            //
            OperatingSystem OS = Environment.OSVersion;
            Version V = OS.Version;
            string Result = "";
            if (OS.Platform == PlatformID.Win32Windows)
            {
                //
                // Test for legacy OSes.
                //
                switch (V.Minor)
                {
                    case 0:
                        Result = "95";
                        break;
                    case 10:
                        if (V.Revision.ToString() == "2222A")
                            Result = "98SE";
                        else
                            Result = "98";
                        break;
                    case 90:
                        Result = "Me";
                        break;
                }
                // Every Win32Windows version reports "Unsupported", whichever case the switch
                // matched.
                return "Unsupported";
            }
            else if (OS.Platform == PlatformID.Win32NT)
            {
                //
                // Test for NT-based OSes
                //
                switch (V.Major)
                {
                    // NT 3.x, NT 4 and version 5.0 also return "Unsupported" at once. Major 5 with
                    // any other minor gives "XP". Major 6 gives "Vista" for minor 0 and "7" for
                    // any other minor, so 6.1, 6.2 and 6.3 all give "7".
                    case 3:
                        Result = "NT 3.51";
                        return "Unsupported";
                    case 4:
                        Result = "NT 4.0";
                        return "Unsupported";
                    case 5:
                        if (V.Minor == 0)
                        {
                            Result = "2000";
                            return "Unsupported";
                        }
                        else
                            Result = "XP";
                        break;
                    case 6:
                        if (V.Minor == 0)
                            Result = "Vista";
                        else
                            Result = "7";
                        break;
                }
            }
            // A major version the switch doesn't list, such as 10, leaves Result at its initial
            // value, and so does any platform other than Win32Windows and Win32NT.
            return Result;
        }

        public static string GetOSBits()
        {
            // Starts as "32-bit", so an instance without an OSArchitecture property reports
            // 32-bit. SQLServer.InstallSQLExpress picks an installer only for "32-bit" or "64-bit"
            // and gives up on anything else.
            string Result = "32-bit";
            try
            {
                ManagementClass objSearch = new ManagementClass("Win32_OperatingSystem");
                // Create object of ManagementClass Type
                foreach (ManagementObject queryObj in objSearch.GetInstances())
                {
                    foreach (PropertyData pd in queryObj.Properties)
                    {
                        if (pd.Name == "OSArchitecture")
                        {
                            Result = pd.Value.ToString();
                            // The break leaves only the property loop; the outer loop still visits
                            // every instance, so the last instance that has OSArchitecture decides
                            // the result.
                            break;
                        }
                    }
                }

            }
            catch
            {
                // Any WMI failure, including a null OSArchitecture value throwing in ToString,
                // yields "Error", which InstallSQLExpress treats as an unsupported system.
                Result = "Error";
            }

            return Result;
        }

        //
        // Service functions.
        //

        public static bool IsServiceInstalled(String ServiceName)
        {
            //
            // Test if a service is installed.
            //
            ServiceController[] Services;
            Services = ServiceController.GetServices();
            foreach (ServiceController SC in Services)
            {
                // Both names are upper-cased, so the match ignores case; for example "sqlbrowser"
                // matches "SQLBrowser".
                if (SC.ServiceName.ToUpper() == ServiceName.ToUpper())
                    return true;
            }
            return false;
        }

        public static bool IsServiceStarted(String ServiceName)
        {
            try
            {
                //
                // Test a service to see if it is stopped or running.
                //
                ServiceController SC = new ServiceController(ServiceName);
                // Only Running counts, so pending and paused states return false. A name with no
                // installed service makes Status throw, and the catch below turns that into false
                // as well.
                if (SC.Status == ServiceControllerStatus.Running)
                    return true;
                else
                    return false;
            }
            catch
            {
                return false;
            }
        }

        public static bool StartService(string ServiceName)
        {
            //
            // Attempt to start a service, wait for it to start,
            // and return true if it started successfully, or false
            // otherwise.
            //
            try
            {
                ServiceController service1 = new ServiceController(ServiceName);
                service1.Refresh();
                // Only a Stopped service is started. One that is already running, pending or
                // paused returns true at once without any waiting.
                if (service1.Status == System.ServiceProcess.ServiceControllerStatus.Stopped)
                {
                    service1.Start();
                    // Blocks for up to 30 seconds. If Running isn't reached in time, WaitForStatus
                    // throws a timeout exception, which the catch turns into false.
                    service1.WaitForStatus(System.ServiceProcess.ServiceControllerStatus.Running, new TimeSpan(0, 0, 30));
                    if (service1.Status != System.ServiceProcess.ServiceControllerStatus.Running)
                        return false;
                }
                return true;
            }
            catch
            {
                return false;
            }
        }
    }
}
