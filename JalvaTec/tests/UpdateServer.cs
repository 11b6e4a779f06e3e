/*
 * Serves test files over HTTP on loopback as an xUnit class fixture. It picks a free port, starts
 * stubs/update_server.py over a temporary root folder, and waits until the port accepts
 * connections. Put writes files under that root and Wait polls conditions while pumping messages.
 * Dispose kills the server and deletes the root. The assembly attribute runs all tests one at a
 * time, since they share static downloader settings and the default proxy.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Windows.Forms;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace JalvaTec.Tests
{
    /// <summary>
    /// Runs stubs/update_server.py on 127.0.0.1 over a temporary folder of the test's files.
    /// </summary>
    public sealed class UpdateServer : IDisposable
    {
        public readonly string Root = Path.Combine(Path.GetTempPath(), "jalvatec-" + Guid.NewGuid().ToString("N"));
        public readonly int Port;
        private readonly Process server;

        public UpdateServer()
        {
            Directory.CreateDirectory(Root);
            // Port 0 lets the system choose a free port, which is read and released for the Python
            // server to bind.
            TcpListener free = new TcpListener(IPAddress.Loopback, 0);
            free.Start();
            Port = ((IPEndPoint)free.LocalEndpoint).Port;
            free.Stop();

            string dir = AppDomain.CurrentDomain.BaseDirectory;
            // Walks up from the test binaries' folder until it finds the stubs folder.
            while (!File.Exists(Path.Combine(dir, "stubs", "update_server.py")))
                dir = Path.GetDirectoryName(dir);
            server = Process.Start(new ProcessStartInfo("python3", "\"" + Path.Combine(dir, "stubs", "update_server.py") + "\" \"" + Root + "\" " + Port) { UseShellExecute = false });
            // Retries connecting until the server is listening, within Wait's 30 seconds.
            Wait(() => { try { new TcpClient("127.0.0.1", Port).Close(); return true; } catch (SocketException) { return false; } });
        }

        public string Proxy { get { return "http://127.0.0.1:" + Port; } }

        public byte[] Put(string path, string text)
        {
            string file = Path.Combine(Root, path);
            Directory.CreateDirectory(Path.GetDirectoryName(file));
            File.WriteAllText(file, text);
            // Returns the bytes as written, so tests compare downloads byte for byte, including
            // encoded non-ASCII text.
            return File.ReadAllBytes(file);
        }

        /// <summary>Pumps the message loop until the condition holds, for at most 30 seconds.</summary>
        public static void Wait(Func<bool> condition)
        {
            Stopwatch sw = Stopwatch.StartNew();
            while (!condition())
            {
                // The failing assertion throws, which ends the loop after 30 seconds.
                Assert.True(sw.Elapsed.TotalSeconds < 30, "timed out");
                // Lets Windows Forms events and control updates run while the test waits.
                Application.DoEvents();
                Thread.Sleep(20);
            }
        }

        public void Dispose()
        {
            server.Kill();
            // Removes the root and every file the tests put there.
            Directory.Delete(Root, true);
        }
    }
}
