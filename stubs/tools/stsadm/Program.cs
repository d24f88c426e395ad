// Stand-in for SharePoint's administration tool stsadm.exe (placed in the hive's BIN folder): only
// "-o execadmsvcjobs", which runs the farm's pending administrative jobs, i.e. the solution deployments,
// retractions and upgrades that are due, on the farm file that SHAREPOINT_FARM names.
using System;
using System.IO;
using System.Reflection;
using System.Runtime.CompilerServices;
using Microsoft.SharePoint;
using Microsoft.SharePoint.Administration;

namespace Stsadm
{
    internal static class Program
    {
        private static int Main(string[] args)
        {
            // started by a Windows path (BIN\stsadm.exe), Mono looks for the stand-in's assemblies one folder too high
            string folder = Path.GetDirectoryName(Assembly.GetEntryAssembly().Location.Replace('\\', '/'));
            AppDomain.CurrentDomain.AssemblyResolve += (sender, e) =>
            {
                string file = Path.Combine(folder, new AssemblyName(e.Name).Name + ".dll");
                return File.Exists(file) ? Assembly.LoadFrom(file) : null;
            };
            return Run(args);
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static int Run(string[] args)
        {
            int operation = Array.IndexOf(args, "-o");
            string name = operation >= 0 && operation + 1 < args.Length ? args[operation + 1] : "";
            if (!string.Equals(name, "execadmsvcjobs", StringComparison.OrdinalIgnoreCase))
            {
                Console.Error.WriteLine("Command line error: the operation \"" + name + "\" is not known to this stsadm.");
                return 1;
            }
            lock (FarmStore.Sync)
            {
                foreach (SPSolution solution in SPFarm.Local.Solutions)
                    solution.RunJobs(Console.Out);
                FarmStore.Save();
            }
            Console.WriteLine("Operation completed successfully.");
            return 0;
        }
    }
}
