/*
 * Reports memory figures in kilobytes. Machine totals are read from /proc/meminfo when that file
 * exists; otherwise ComputerInfo's byte counts are divided by 1024. Process figures come from the
 * working set and the GC heap.
 */
using System;
using System.Diagnostics;
using System.IO;
using Microsoft.VisualBasic.Devices;

namespace Welvoro.CoolSim
{
    /// <summary>
    /// Memory figures of this machine and process, in kilobytes, for the status strip's memory
    /// chart.
    /// </summary>
    public static class HostMachine
    {
        public static UInt64 GetTotalMachineMemory()
        {
            // meminfo values are already in kB, so only the ComputerInfo branch divides.
            return File.Exists("/proc/meminfo") ? readMemInfo("MemTotal:") : new ComputerInfo().TotalPhysicalMemory / 1024;
        }

        public static UInt64 GetAvailableMachineMemory()
        {
            return File.Exists("/proc/meminfo") ? readMemInfo("MemAvailable:") : new ComputerInfo().AvailablePhysicalMemory / 1024;
        }

        public static Int64 GetCurrentProcessMemory()
        {
            return Process.GetCurrentProcess().WorkingSet64 / 1024;
        }

        public static Int64 GetCurrentGCMemory()
        {
            // Passing false skips forcing a collection, so unreclaimed garbage may be counted.
            return GC.GetTotalMemory(false) / 1024;
        }

        // A /proc/meminfo line reads e.g. "MemTotal:       16314592 kB".
        static UInt64 readMemInfo(string key)
        {
            foreach (string line in File.ReadAllLines("/proc/meminfo"))
            {
                // The first line starting with the key wins, and only the first token after the
                // key is parsed, such as "16314592".
                if (line.StartsWith(key))
                    return UInt64.Parse(line.Substring(key.Length).Trim().Split(' ')[0]);
            }
            // A missing key yields 0 instead of throwing.
            return 0;
        }
    }
}
