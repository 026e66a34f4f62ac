/*
 * Console entry point that prints the runner and DLL versions. It runs the update from all locks
 * only when the first argument is exactly /a, and prints any exception on a single line.
 */
using System;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace lvUpdateRunner
{
    [StandardModule]
    internal sealed class lvUpdateRunner
    {
        /// <summary>
        /// Built during class initialisation, before Main's try block runs, so an exception from
        /// this constructor is not caught below.
        /// </summary>
        static private ZenteBex.lvupdate.clsUpdate theUpdater = new ZenteBex.lvupdate.clsUpdate();

        [STAThread]
        public static void Main()
        {
            int Result;
            try
            {
                System.Console.WriteLine("Runner Version=1.04");
                System.Console.WriteLine(string.Format("DLL Version={0}", theUpdater.GetVersion()));
                System.Collections.ObjectModel.ReadOnlyCollection<string> Args = My.MyProject.Application.CommandLineArgs;
                if (Args.Count > 0)
                {
                    // Case-sensitive match, so /A is not accepted; arguments after the first are
                    // ignored.
                    if (Args[0] == "/a")
                    {
                        System.Console.WriteLine("DLL Starting");
                        Result = theUpdater.UpdateFromAllLocks();
                        // Result is only printed; Main returns void, so the exit code does not
                        // carry it.
                        System.Console.WriteLine(string.Format("DLL Result={0}", Result));
                    }
                    else
                    {
                        System.Console.WriteLine("No action performed (use /a for update)");
                    }
                }
            }
            catch (Exception e)
            {
                // For example, "at A\r\nat B" becomes "at A|at B".
                System.Console.WriteLine("Exception=" + e.ToString().Replace("\n", "|").Replace("\r", ""));
            }
        }
    }
}
