// Stand-in for the Fusion adapter (Contemplas.Fusion.Valnebex.TestAdapter.exe), a program that is not
// here. The Browser's "Export to Fusion" runs it with -personid="<global id>" -outputfolder="<session
// folder>" -sessiondate=<date>, looking for it in the working folder and then in
// <Program Files>\dornevo\ProEclipse. Instead of handing the session to Fusion it keeps a record: each
// call appends one line, its arguments separated by tabs, to $FUSION_ADAPTER_RECORD (default
// fusion-adapter.txt in the user's local application data folder), and prints them.
using System;
using System.IO;

namespace FusionAdapter
{
    class Program
    {
        static int Main(string[] args)
        {
            string record = Environment.GetEnvironmentVariable("FUSION_ADAPTER_RECORD");
            if (string.IsNullOrEmpty(record))
                record = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "fusion-adapter.txt");
            Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(record)));
            File.AppendAllText(record, string.Join("\t", args) + Environment.NewLine);
            Console.WriteLine("Fusion adapter stand-in: " + string.Join(" ", args));
            return 0;
        }
    }
}
