/*
 * Runs frmGuncelle in process, and JalvaTec.exe as a separate mono process, with the UpdateServer
 * fixture acting as HTTP proxy, so the program's download addresses are served from the fixture's
 * files. The end-to-end tests copy the exe and the System.*.dll files into a fresh temp folder and
 * start it with an argument. They find its window by title with xdotool and type keys, so they
 * need an X display, mono and xdotool.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Windows.Forms;
using Xunit;

namespace JalvaTec.Tests
{
    public class ProgramTests : IClassFixture<UpdateServer>
    {
        private readonly UpdateServer server;

        public ProgramTests(UpdateServer server)
        {
            this.server = server;
        }

        [Fact]
        public void FrmGuncelleDownloadsTheProgramIntoItsFolder()
        {
            byte[] data = server.Put("prg/lanravex/ogretmen.rar", new string('o', 300000));
            // Skips the confirmation so the form starts downloading as soon as it is shown.
            Program.DOWNLOAD_WITHOUT_CONFIRM = true;
            Program.PROGRAM_TO_DOWNLOAD = DownloadFileAssets.GetDownloadFileInfo(ProgramType.LANRAVEX_OGRT);
            // Builds the path the form uses, target folder plus file name, and deletes any
            // leftover so an old file cannot pass the test.
            string target = Path.Combine(DownloadFileAssets.GetTargetDirInfo(Program.PROGRAM_TO_DOWNLOAD), "ogretmen.rar");
            if (File.Exists(target)) File.Delete(target);
            // Sends the form's request to the fixture, which serves prg/lanravex/ogretmen.rar from
            // its root.
            WebRequest.DefaultWebProxy = new WebProxy(server.Proxy);

            using (frmGuncelle form = new frmGuncelle())
            {
                form.Show();
                ProgressBar bar = form.Controls.OfType<ProgressBar>().Single();
                // Waits for a full bar and a file of the full length, pumping messages so the
                // form's progress updates run.
                UpdateServer.Wait(() => bar.Value == 100 && File.Exists(target) && new FileInfo(target).Length == data.Length);
            }
            Assert.Equal(data, File.ReadAllBytes(target));
        }

        [Fact]
        public void WithoutArgumentTheUpdateArrivesBesideTheExeThatCarriesTheLibrary()
        {
            byte[] data = server.Put("prg/lanravex/LANRAVEX.rar", "güncelleme");
            string dir = CopyOfTheProgram();
            // Only the exe and the System.*.dll files are copied, so the library is absent beside
            // the copy.
            Assert.False(File.Exists(Path.Combine(dir, "Selnonor.Lanravex.Security.dll")));

            // An empty argument leads to the Onay question, and Return accepts the default button.
            Process program = Start(dir, "", "^Onay$", "Return");
            string target = Path.Combine(dir, "LANRAVEX.rar");
            UpdateServer.Wait(() => File.Exists(target) && new FileInfo(target).Length == data.Length);
            // The program is still running after the download, so the test ends it itself.
            Assert.False(program.HasExited);
            program.Kill();
        }

        [Fact]
        public void AWrongArgumentShowsTheParametersAndEnds()
        {
            // An unknown argument opens a window titled with "Parametre"; after Return the program
            // must exit within 30 seconds.
            Process program = Start(CopyOfTheProgram(), "ANY", "^Parametre", "Return");
            Assert.True(program.WaitForExit(30000));
        }

        [Fact]
        public void DecliningDownloadsNothingAndEnds()
        {
            server.Put("prg/lanravex/sms.rar", "sms");
            string dir = CopyOfTheProgram();
            // Tab moves focus off the default button before Return, so the download is declined,
            // the program exits, and no sms.rar appears.
            Process program = Start(dir, "SMS", "^Onay$", "Tab Return");
            Assert.True(program.WaitForExit(30000));
            Assert.False(File.Exists(Path.Combine(dir, "sms.rar")));
        }

        private static string CopyOfTheProgram()
        {
            // CodeBase is a URI, so it is turned into a local path to find the build folder.
            string from = Path.GetDirectoryName(new Uri(typeof(frmGuncelle).Assembly.CodeBase).LocalPath);
            string dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName;
            foreach (string file in Directory.GetFiles(from, "System.*.dll").Concat(new[] { Path.Combine(from, "JalvaTec.exe") }))
                File.Copy(file, Path.Combine(dir, Path.GetFileName(file)));
            return dir;
        }

        /// <summary>Starts JalvaTec.exe as a user does, waits for its window and types the keys into it.</summary>
        private Process Start(string dir, string args, string window, string keys)
        {
            // The program runs from the copy's folder, gets the fixture as proxy through
            // http_proxy, and MONO_IOMAP lets Mono resolve Windows-style paths.
            ProcessStartInfo psi = new ProcessStartInfo("mono", "JalvaTec.exe " + args) { WorkingDirectory = dir, UseShellExecute = false };
            psi.EnvironmentVariables["http_proxy"] = server.Proxy;
            psi.EnvironmentVariables["MONO_IOMAP"] = "all";
            Process program = Process.Start(psi);
            // --sync blocks until a visible window whose title matches the pattern exists, then
            // focuses it.
            Xdotool("search --sync --onlyvisible --name '" + window + "' windowfocus");
            Xdotool("key " + keys);
            return program;
        }

        private static void Xdotool(string args)
        {
            // timeout caps each xdotool call at 30 seconds; any nonzero exit, including a timeout,
            // fails the test.
            Process x = Process.Start(new ProcessStartInfo("timeout", "30 xdotool " + args) { UseShellExecute = false });
            x.WaitForExit();
            Assert.Equal(0, x.ExitCode);
        }
    }
}
