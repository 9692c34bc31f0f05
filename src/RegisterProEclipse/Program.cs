using System;
using System.Diagnostics;
using System.IO;

namespace RegisterProEclipse
{
    class Program
    {
        static void Main(string[] args)
        {
            try
            {
                // get the ProgramFiles folder for this system
                string programFilesFolder = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles);
                
                // default to registering the redirect DLL
                bool bRegister = true;
                // Only an exact "-u" as the first argument reverses the swap; any other argument,
                // or none, registers the newer control.
                if (args.Length > 0)
                {
                    // allow an option to unregister the redirect DLL
                    if (args[0] == "-u")
                    {
                        bRegister = false;
                    }
                }    
                // find the full path to the Eclipse library
                programFilesFolder = Path.Combine(programFilesFolder, "Valnebex");
                string eclipseLibPath = Path.Combine(programFilesFolder, "Eclipse");
                eclipseLibPath = Path.Combine(eclipseLibPath, "Eclipse.ocx");

                // get the full path to the proEclipse library
                string proEclipseLibPath = Path.Combine(programFilesFolder, "proEclipse");
                proEclipseLibPath = Path.Combine(proEclipseLibPath, "Eclipse.ocx");

                // create the process to unregister the DLL being replaced
                Process   DllUtilityProcess = new Process();
         
                // set the file for the launch
                DllUtilityProcess.StartInfo.FileName = "regsvr32.exe";
                // Order matters: the control that is active now is unregistered before the other
                // is registered, so the two Eclipse.ocx files are never registered at the same
                // time. /s suppresses regsvr32 dialogs, and the path is quoted because Program
                // Files contains spaces.
                DllUtilityProcess.StartInfo.Arguments = bRegister ? "-u /s \"" + eclipseLibPath + "\"" : "-u /s \"" + proEclipseLibPath + "\"";
                DllUtilityProcess.StartInfo.UseShellExecute = false;
                DllUtilityProcess.StartInfo.CreateNoWindow = true;
                // Standard output is redirected but never read; with /s regsvr32 should write
                // little, so the pipe is not expected to fill and block WaitForExit.
                DllUtilityProcess.StartInfo.RedirectStandardOutput = true;
                
                // start the process
                DllUtilityProcess.Start();
                
                // wait for it to finish
                DllUtilityProcess.WaitForExit();
         
                // close the process
                DllUtilityProcess.Close();   
                
                // create the process again to register the replacement DLL
                DllUtilityProcess = new Process();
         
                // set the file for the launch
                DllUtilityProcess.StartInfo.FileName = "regsvr32.exe";
                // Mirror of the first step: register swaps in proEclipse, -u swaps back to
                // Eclipse. The second step runs even if the first failed, since regsvr32's exit
                // code is never checked.
                DllUtilityProcess.StartInfo.Arguments = bRegister ? "/s \"" + proEclipseLibPath + "\"" : "/s \"" + eclipseLibPath + "\"";
                DllUtilityProcess.StartInfo.UseShellExecute = false;
                DllUtilityProcess.StartInfo.CreateNoWindow = true;
                DllUtilityProcess.StartInfo.RedirectStandardOutput = true;
                
                // start the process
                DllUtilityProcess.Start();
                
                // wait for it to finish
                DllUtilityProcess.WaitForExit();
         
                // close the process
                DllUtilityProcess.Close();                
            }
            catch 
            {
            }

            // A failure to start regsvr32 is swallowed by the empty catch, so the exit code is
            // always 0.
            return;
        }
    }
}
