// Stand-in for Windows' regsvr32.exe, which is not here. Instead of the registry it keeps its own
// record: a plain file, one registered control's full path a line, at $REGSVR32_RECORD (default
// regsvr32.txt in the user's local application data folder). "/s PATH" registers PATH, "/u /s PATH"
// (or -u, -s) unregisters it; a file that does not exist fails as LoadLibrary would (exit code 3).
using System;
using System.IO;
using System.Linq;

namespace Regsvr32
{
    class Program
    {
        static int Main(string[] args)
        {
            bool unregister = args.Any(a => a.ToLowerInvariant() == "/u" || a.ToLowerInvariant() == "-u");
            bool silent = args.Any(a => a.ToLowerInvariant() == "/s" || a.ToLowerInvariant() == "-s");
            string control = args.FirstOrDefault(a => !a.StartsWith("/") && !a.StartsWith("-"));
            if (control == null)
            {
                Console.Error.WriteLine("regsvr32: no file name given");
                return 1;
            }
            control = Path.GetFullPath(control);
            if (!File.Exists(control))
            {
                Console.Error.WriteLine("regsvr32: the module \"" + control + "\" failed to load");
                return 3;
            }

            string record = Environment.GetEnvironmentVariable("REGSVR32_RECORD");
            if (string.IsNullOrEmpty(record))
                record = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "regsvr32.txt");
            var registered = File.Exists(record) ? File.ReadAllLines(record).ToList() : new System.Collections.Generic.List<string>();
            registered.Remove(control);
            if (!unregister)
                registered.Add(control);
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(record)));
            File.WriteAllLines(record, registered);

            if (!silent)
                Console.WriteLine((unregister ? "DllUnregisterServer" : "DllRegisterServer") + " in " + control + " succeeded.");
            return 0;
        }
    }
}
