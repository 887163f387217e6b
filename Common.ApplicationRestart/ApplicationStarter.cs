/*
 * Waits, deletes a list of files, then starts a program, unless a process with that program's name
 * is already running. Main calls ParseArgument, which fills the static fields: the file to launch,
 * the sleep interval and, through GetFilesToDelete, the files to delete. Main then sleeps, deletes
 * each listed file, checks that the target exists and starts it through the shell. Each method
 * shows its exceptions in a message box instead of throwing them, so a parse error can leave the
 * fields partly set.
 */
using Microsoft.VisualBasic.CompilerServices;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows;


namespace Common.ApplicationRestart
{
    [StandardModule]
    internal sealed class ApplicationStarter
    {
        private const string ConstClassName = "ApplicationStarter";

        /// <summary>
        /// Set only from the first command-line argument.
        /// </summary>
        private static FileInfo FIFileToLaunch;

        /// <summary>
        /// Empty unless ParseArgument finds a well-formed -delete argument and replaces this list.
        /// </summary>
        private static List<FileInfo> FIListOfFilesToDelete = new List<FileInfo>();

        /// <summary>
        /// Milliseconds. The second argument overrides it when that argument parses as an int.
        /// </summary>
        private static int SleepInterval = 3000;

        [STAThread]
        public static int Main(string[] args)
        {
            // Never reassigned to another value, so Main returns -1 after a successful launch as
            // well as after an error.
            int exitCode = -1;
            string methodName = string.Format("{0} - {1}", "ApplicationStarter", "Main");
            try
            {
                // The bool result is ignored. Main goes on with whatever fields ParseArgument
                // managed to set.
                ApplicationStarter.ParseArgument(args);
                // The wait comes before any deletion or launch.
                Thread.Sleep(SleepInterval);
                List<FileInfo>.Enumerator enumerator = FIListOfFilesToDelete.GetEnumerator();
                try
                {
                    while (enumerator.MoveNext())
                    {
                        FileInfo file = enumerator.Current;
                        // A failed Delete throws to the outer catch, which skips the remaining
                        // deletions and the launch.
                        file.Delete();
                    }
                }
                finally
                {
                    enumerator.Dispose();
                }
                if (!FIFileToLaunch.Exists)
                {
                    throw new Exception(string.Format("File not found : {0}", FIFileToLaunch.Name));
                }
                // Removes the last four characters to get a bare process name, for example
                // "App.exe" becomes "App". GetProcessesByName expects the name without its
                // extension.
                string processName = FIFileToLaunch.Name.Substring(0, FIFileToLaunch.Name.Length - 4);
                // If any process with that name is running, Main shows a message and returns
                // without starting another instance.
                if (Process.GetProcessesByName(processName).Length != 0)
                {
                    MessageBox.Show(string.Format("Process.GetProcessesByName({0}).Length <> 0 {0}{1}\r\n                                {1}\r\n                                Can't launch : {2}", processName, Environment.NewLine, FIFileToLaunch.Name), "ApplicationStarter", MessageBoxButton.OK, MessageBoxImage.Hand);
                    exitCode = -1;
                    return exitCode;
                }
                Process process = new Process();
                // UseShellExecute makes the operating system shell start the file.
                ProcessStartInfo startInfo = new ProcessStartInfo
                {
                    FileName = FIFileToLaunch.FullName,
                    UseShellExecute = true
                };
                process.StartInfo = startInfo;
                process.Start();
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                MessageBox.Show(ex.Message, methodName, MessageBoxButton.OK, MessageBoxImage.Exclamation);
                ProjectData.ClearProjectError();
            }
            return exitCode;
        }

        private static bool ParseArgument(string[] _args)
        {
            bool result = false;
            string methodName = string.Format("{0} - {1}", "ApplicationStarter", "ParseArgument");
            try
            {
                // Example: the arguments "C:\App.exe" "5000" set the launch target and a 5000 ms
                // wait.
                if (_args != null && Enumerable.Any(_args))
                {
                    string fileName = _args[0];
                    if (string.IsNullOrEmpty(fileName))
                    {
                        throw new Exception(string.Format("String.IsNullOrEmpty(sFileName)"));
                    }
                    FIFileToLaunch = new FileInfo(fileName);
                    if (Enumerable.Count(_args) > 1)
                    {
                        // On a parse failure SleepInterval keeps its 3000 default.
                        int parsedInterval;
                        if (int.TryParse(_args[1], out parsedInterval))
                        {
                            SleepInterval = parsedInterval;
                        }
                    }
                }
                // Scans every argument, the first included. SingleOrDefault throws if more than
                // one argument starts with "-delete". That exception is caught below, and result
                // stays false.
                string deleteArgument = Enumerable.SingleOrDefault(Enumerable.Where(_args, (string x) => x.StartsWith("-delete")));
                if (deleteArgument != null)
                {
                    // Stops in an attached debugger each time a -delete argument is processed.
                    if (Debugger.IsAttached)
                    {
                        Debugger.Break();
                    }
                    // "-delete{a.dll, b.dll}" splits into "-delete", "a.dll, b.dll" and an empty
                    // string, which is three parts. Any other shape leaves the delete list
                    // unchanged.
                    string[] deleteParts = deleteArgument.Split('{', '}');
                    if (Enumerable.Count(deleteParts) == 3)
                    {
                        FIListOfFilesToDelete = ApplicationStarter.GetFilesToDelete(deleteParts[1]);
                    }
                }
                result = true;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                MessageBox.Show(ex.Message, methodName, MessageBoxButton.OK, MessageBoxImage.Exclamation);
                ProjectData.ClearProjectError();
            }
            return result;
        }

        private static List<FileInfo> GetFilesToDelete(string _sFilesToDelete)
        {
            List<FileInfo> filesToDelete = new List<FileInfo>();
            string methodName = string.Format("{0} - {1}", "ApplicationStarter", "GetFilesToDelete");
            try
            {
                // "a.dll, b.dll" becomes "a.dll" and " b.dll". Empty entries such as those from
                // ",," are dropped, and the Trim below removes the leading space.
                string[] fileNames = _sFilesToDelete.Split(new char[1]
                {
                ','
                }, StringSplitOptions.RemoveEmptyEntries);
                List<string>.Enumerator enumerator = fileNames.ToList().GetEnumerator();
                try
                {
                    while (enumerator.MoveNext())
                    {
                        string fileName = enumerator.Current;
                        fileName = fileName.Trim();
                        FileInfo fileInfo = new FileInfo(fileName);
                        // Paths that do not exist are skipped without a message, so Main only
                        // deletes files that existed at parse time.
                        if (fileInfo.Exists)
                        {
                            filesToDelete.Add(fileInfo);
                        }
                    }
                }
                finally
                {
                    enumerator.Dispose();
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                MessageBox.Show(ex.Message, methodName, MessageBoxButton.OK, MessageBoxImage.Exclamation);
                ProjectData.ClearProjectError();
            }
            return filesToDelete;
        }
    }

}
