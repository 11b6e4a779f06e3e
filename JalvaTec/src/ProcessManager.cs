/*
 * Static helpers that take a fresh snapshot of local processes from Process.GetProcesses(".") on
 * every call; nothing is cached. The listing and lookup methods read names, ids, window titles and
 * loaded modules. Most of them wrap each process in a catch that skips any process whose details
 * cannot be read, so results may be partial rather than failing. KillProcessByName builds on the
 * name and file-description lookups, and KillAllProcessByName builds on ListAllProcesses.
 * StartProcess wraps Process.Start and swallows its errors.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.Diagnostics;


namespace JalvaTec
{
    public static class ProcessManager
    {

        /// <summary>
        /// Bilgisayarda çalışan tüm programlar.
        /// </summary>
        /// <returns>UserProcess</returns>
        public static List<UserProcess> ListAllProcesses()
        {
            // The id is stored as a string, which KillAllProcessByName later parses back with
            // int.Parse.
            List<UserProcess> up = new List<UserProcess>();
            UserProcess upx = null;
            Process[] prs = Process.GetProcesses(".");
            foreach (Process pr in prs)
            {
                try
                {
                    upx = new UserProcess();
                    upx.ProcessName = pr.ProcessName;
                    upx.ProcessId = pr.Id.ToString();
                    up.Add(upx);
                }
                catch
                {
                    continue;
                }
            }
            return up;
        }

        /// <summary>
        /// Bilgisayarda çalışan tüm uygulamalar.
        /// </summary>
        /// <returns></returns>
        public static List<UserApplication> ListAllApplications()
        {
            List<UserApplication> ua = new List<UserApplication>();
            UserApplication uax = null;

            StringBuilder s = new StringBuilder();

            Process[] prs = Process.GetProcesses(".");
            foreach (Process pr in prs)
            {
                try
                {
                    s.Append("ProcessName :" + pr.ProcessName);
                    s.Append(Environment.NewLine);
                    s.Append("MainWindowTitle :" + pr.MainWindowTitle);
                    s.Append(Environment.NewLine);
                    try { s.Append("FileDescription :" + pr.MainModule.FileVersionInfo.FileDescription); }
                    catch { }
                    s.Append(Environment.NewLine);
                    s.Append("--------------");
                    s.Append(Environment.NewLine);

                    // Processes without a main window report an empty MainWindowTitle, so only
                    // windowed applications are returned.
                    if (pr.MainWindowTitle.Length > 0)
                    {
                        uax = new UserApplication();
                        uax.WindowTitle = pr.MainWindowTitle;
                        uax.ProcessName = pr.ProcessName;
                        ua.Add(uax);
                    }

                }
                catch
                {
                    continue;
                }

            }

            return ua;

        }


        /// <summary>
        /// Builds a text report of every module of every readable process, giving name, path,
        /// memory size and file version, with each block ending in a blank line.
        /// </summary>
        public static string ListAllByImageName()
        {
            StringBuilder sb = new StringBuilder();
            Process[] prs = Process.GetProcesses(".");
            foreach (Process pr in prs)
            {
                try
                {
                    // Reading Modules throws for processes whose modules cannot be read, which
                    // drops that process entirely. A null FileVersion makes the ToString below
                    // throw as well, which drops the rest of that process's modules.
                    foreach (ProcessModule module in pr.Modules)
                    {
                        sb.Append("Image Name:\t" + module.ModuleName + Environment.NewLine);
                        sb.Append("File Path:\t\t" + module.FileName + Environment.NewLine);
                        sb.Append("Memory Size:\t" + module.ModuleMemorySize.ToString() + Environment.NewLine);
                        sb.Append("Version:\t\t" + module.FileVersionInfo.FileVersion.ToString() + Environment.NewLine);
                        sb.Append(Environment.NewLine);
                    }
                }
                catch
                {
                    continue;
                }
            }

            return sb.ToString();
        }


        /// <summary>
        /// IsProgramRunning
        /// Verilen programın çalışır durumda olup olmadığına bakar.
        /// </summary>
        /// <param name="processName">Aranacak Program. file.exe gibi</param>
        /// <returns>Program çalışırınsa ture döner</returns>
        public static bool CheckForProcessByName(string processName)
        {
            bool bRet = false;
            Process[] prs = Process.GetProcesses(".");
            foreach (Process pr in prs)
            {
                // Case-insensitive substring test that stops at the first hit, so "pad" matches
                // notepad. ProcessName carries no extension, so "notepad.exe" does not match.
                if (pr.ProcessName.ToLower().Contains(processName.ToLower()))
                {
                    bRet = true;
                    break;
                }
            }

            return bRet;
        }

        public static bool CheckForProcessByImageName(string processImageName)
        {
            bool bRet = false;
            Process[] prs = Process.GetProcesses(".");
            foreach (Process pr in prs)
            {
                try
                {
                    foreach (ProcessModule module in pr.Modules)
                    {
                        // Exact case-insensitive match against module names, which do include the
                        // extension. A process counts if it merely loads that module, and the loop
                        // keeps scanning after a hit without changing the result.
                        if (module.ModuleName.ToLower() == processImageName.ToLower())
                            bRet = true;
                    }
                }
                catch
                {
                    continue;
                }
            }

            return bRet;
        }


        /// <summary>
        /// ApplicationByName methodu ile verilen uygulama, uygulama çalışır durumda olup olmadığına bakar.
        /// </summary>
        /// <param name="AppName">Aranacak Uygulama, file.exe gibi</param>
        /// <returns>Aranacak uygulama çalışır durumda ise, True değerini döndürür.</returns>
        public static bool CheckForApplicationByName(string AppName)
        {
            bool bRet = false;
            Process[] prs = Process.GetProcesses(".");
            foreach (Process pr in prs)
            {
                try
                {
                    // Whole-name case-insensitive equality, so, unlike CheckForProcessByName,
                    // "pad" does not match notepad.
                    if (pr.ProcessName.ToLower() == AppName.ToLower())
                    {
                        bRet = true;
                    }
                }
                catch
                {
                    continue;
                }
            }

            return bRet;


        }

        public static Process GetApplicationByName(string AppName)
        {
            Process[] prs = Process.GetProcesses(".");
            foreach (Process pr in prs)
            {
                try
                {
                    // Returns the first match in snapshot order; any further processes with the
                    // same name are ignored.
                    if (pr.ProcessName.ToLower() == AppName.ToLower())
                    {
                        return pr;
                    }

                }
                catch
                {
                    continue;
                }
            }
            return null;
        }


        public static Process GetApplicationByFileDescription(string fd)
        {
            Process[] prs = Process.GetProcesses(".");
            foreach (Process pr in prs)
            {
                try
                {
                    // Case-sensitive substring match on the main module's description. A process
                    // whose MainModule cannot be read, or whose description is null, throws and is
                    // skipped.
                    if (pr.MainModule.FileVersionInfo.FileDescription.Contains(fd))
                    {
                        return pr;
                    }

                }
                catch
                {
                    continue;
                }
            }

            return null;
        }



        public static bool FindProcessById(string processId)
        {
            bool bRet = false;
            Process[] prs = Process.GetProcesses(".");
            foreach (Process pr in prs)
            {
                // Compares string forms, so "42" finds process 42 but "0042" or " 42" does not.
                if (pr.Id.ToString() == processId)
                {
                    bRet = true;
                    break;
                }
            }
            return bRet;
        }

        /// <summary>
        /// KillProcessByName
        /// Verilen program çalışır durumda ise, öldürür.
        /// </summary>
        /// <param name="name">Öldürülmek istenen programın tam adı. Örn: notepad, winword...vb. gibi</param>
        /// <returns></returns>
        public static bool KillProcessByName(string name)
        {
            // Looks up by exact name first and falls back to a file-description substring, then
            // kills at most one process. It also returns true when nothing is found, and returns
            // false only when Kill throws.
            Process rp = GetApplicationByName(name);
            if (rp == null)
                rp = GetApplicationByFileDescription(name);

            try
            {
                if (rp != null)
                    rp.Kill();

                return true;
            }
            catch
            {
                return false;
            }
        }


        /// <summary>
        /// KillAllProcessByName
        /// Verilen program çalışır durumda ise, öldürür.
        /// </summary>
        /// <param name="name">Öldürülmek istenen programın tam adı. Örn: notepad</param>
        /// <returns></returns>
        public static void KillAllProcessByName(string name)
        {
            // Takes its own snapshot through ListAllProcesses, then reopens each matching process
            // by id before killing it.
            List<UserProcess> myProcessList = ListAllProcesses();
            foreach (UserProcess up in myProcessList)
            {
                // Case-sensitive equality, unlike the other name lookups here. A process that
                // exits between the snapshot and the kill throws inside the inner try and is
                // skipped.
                if (up.ProcessName == name)
                    try { Process.GetProcessById(int.Parse(up.ProcessId)).Kill(); }
                    catch { }

            }
        }


        /// <summary>
        /// Verilen dosyanın çalışmasını veya verilen URL'in web browser'da açılmasını sağlar
        /// </summary>
        /// <param name="fileName">Dosya ismi veya URL. file.exe veya www.google.com gibi.</param>
        public static void StartProcess(string fileName)
        {
            // Runs fileName with no arguments by passing an empty string to the two-argument
            // overload.
            StartProcess(fileName, string.Empty);
        }


        /// <summary>
        /// Verilen dosyanın çalışmasını veya verilen URL'in web browser'da açılmasını sağlar
        /// </summary>
        /// <param name="fileName">Dosya ismi veya URL. file.exe veya www.google.com gibi.</param>
        /// <param name="prms">Exe dosyasına gönderilecek parametre file.exe ile birlikte kullanılır</param>
        public static void StartProcess(string fileName, string prms)
        {
            try
            {
                // Any failure from Process.Start is swallowed, so callers cannot tell whether
                // anything started.
                Process.Start(fileName, prms);
            }
            catch
            {
            }
        }


    }
}
