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

        private static FileInfo FIFileToLaunch;

        private static List<FileInfo> FIListOfFilesToDelete = new List<FileInfo>();

        private static int SleepInterval = 3000;

        [STAThread]
        public static int Main(string[] args)
        {
            // Stays -1 even after a successful start, so the exit code does not tell success from
            // failure.
            int num = -1;
            string text = string.Format("{0} - {1}", "ApplicationStarter", "Main");
            try
            {
                string.Format("{0}", text);
                // The return value is ignored; ParseArgument reports its own errors and Main
                // carries on with whatever state was set.
                ApplicationStarter.ParseArgument(args);
                // The wait happens before any deletion, which gives the program being restarted
                // time to exit and release the files it holds.
                Thread.Sleep(SleepInterval);
                string.Format("{0}  Sleepinterval : {1}", text, SleepInterval);
                List<FileInfo>.Enumerator enumerator = FIListOfFilesToDelete.GetEnumerator();
                try
                {
                    while (enumerator.MoveNext())
                    {
                        FileInfo current = enumerator.Current;
                        // A failed delete jumps to the catch and skips the launch, so a locked
                        // file stops the restart.
                        current.Delete();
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
                // Assumes the name ends in a four-character extension such as ".exe": "App.exe"
                // gives "App", the name GetProcessesByName expects. A name shorter than four
                // characters throws and lands in the catch below.
                string text2 = FIFileToLaunch.Name.Substring(0, FIFileToLaunch.Name.Length - 4);
                // A running copy blocks the launch and returns -1.
                if (Process.GetProcessesByName(text2).Length != 0)
                {
                    MessageBox.Show(string.Format("Process.GetProcessesByName({0}).Length <> 0 {0}{1}\r\n                                {1}\r\n                                Can't launch : {2}", text2, Environment.NewLine, FIFileToLaunch.Name), "ApplicationStarter", MessageBoxButton.OK, MessageBoxImage.Hand);
                    num = -1;
                    return num;
                }
                Process process = new Process();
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
                Exception ex2 = ex;
                MessageBox.Show(ex2.Message, text, MessageBoxButton.OK, MessageBoxImage.Exclamation);
                ProjectData.ClearProjectError();
            }
            return num;
        }

        private static bool ParseArgument(string[] _args)
        {
            bool result = false;
            string text = string.Format("{0} - {1}", "ApplicationStarter", "ParseArgument");
            try
            {
                string[] array = _args;
                string text2 = default(string);
                if (array != null && Enumerable.Any(array))
                {
                    string text3 = array[0];
                    if (string.IsNullOrEmpty(text3))
                    {
                        throw new Exception(string.Format("String.IsNullOrEmpty(sFileName)"));
                    }
                    // With no arguments this is never set, and Main then fails on a null
                    // FIFileToLaunch, which its catch reports.
                    FIFileToLaunch = new FileInfo(text3);
                    if (Enumerable.Count(array) > 1)
                    {
                        // On a parse failure SleepInterval keeps its 3000 default.
                        int parsedInterval;
                        if (int.TryParse(array[1], out parsedInterval))
                        {
                            SleepInterval = parsedInterval;
                        }
                    }
                    string.Format("{0}  Sleepinterval : {1}", text, SleepInterval);
                }
                // SingleOrDefault throws if two arguments start with "-delete"; that exception is
                // caught here, so the launch still goes ahead but nothing is deleted. If args is
                // null, Where throws and no deletion list is read either.
                text2 = Enumerable.SingleOrDefault(Enumerable.Where(array, (string x) => x.StartsWith("-delete")));
                if (text2 != null)
                {
                    if (Debugger.IsAttached)
                    {
                        Debugger.Break();
                    }
                    // Expects a form like "-delete{a.txt,b.log}": splitting on the braces gives
                    // exactly three parts, with the list in the middle. Any other shape is
                    // silently ignored.
                    string[] array2 = text2.Split('{', '}');
                    if (Enumerable.Count(array2) == 3)
                    {
                        FIListOfFilesToDelete = ApplicationStarter.GetFilesToDelete(array2[1]);
                    }
                }
                result = true;
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                MessageBox.Show(ex2.Message, text, MessageBoxButton.OK, MessageBoxImage.Exclamation);
                ProjectData.ClearProjectError();
            }
            return result;
        }

        /// <summary>
        /// Keeps only paths that exist when parsed. Entries are trimmed, and empty entries between
        /// commas are dropped.
        /// </summary>
        private static List<FileInfo> GetFilesToDelete(string _sFilesToDelete)
        {
            List<FileInfo> list = new List<FileInfo>();
            string text = string.Format("{0} - {1}", "ApplicationStarter", "GetFilesToDelete");
            try
            {
                string[] array = _sFilesToDelete.Split(new char[1]
                {
                ','
                }, StringSplitOptions.RemoveEmptyEntries);
                List<string>.Enumerator enumerator = array.ToList().GetEnumerator();
                try
                {
                    while (enumerator.MoveNext())
                    {
                        string current = enumerator.Current;
                        current = current.Trim();
                        FileInfo fileInfo = new FileInfo(current);
                        if (fileInfo.Exists)
                        {
                            list.Add(fileInfo);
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
                Exception ex2 = ex;
                MessageBox.Show(ex2.Message, text, MessageBoxButton.OK, MessageBoxImage.Exclamation);
                ProjectData.ClearProjectError();
            }
            return list;
        }
    }

}
