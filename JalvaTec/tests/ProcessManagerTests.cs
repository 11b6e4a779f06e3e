/*
 * Looks up the test's own process by name and id, and kills copies of /bin/sleep under a random
 * name, so only processes with that name can match. An ordinary sleep started alongside must
 * survive. Requires a Unix system with /bin/sleep and chmod.
 */
using System;
using System.Diagnostics;
using System.IO;
using Xunit;

namespace JalvaTec.Tests
{
    public class ProcessManagerTests
    {
        [Fact]
        public void TheRunningProcessIsFoundByNameAndId()
        {
            Process me = Process.GetCurrentProcess();
            Assert.True(ProcessManager.CheckForProcessByName(me.ProcessName));
            Assert.Equal(me.Id, ProcessManager.GetApplicationByName(me.ProcessName).Id);
            Assert.True(ProcessManager.FindProcessById(me.Id.ToString()));
            Assert.Contains(ProcessManager.ListAllProcesses(), p => p.ProcessId == me.Id.ToString());
        }

        [Fact]
        public void KillingByNameTouchesOnlyThatName()
        {
            // A 14-character random name that no other process will share.
            string name = "jt" + Guid.NewGuid().ToString("N").Substring(0, 12);
            string copy = Path.Combine(Path.GetTempPath(), name);
            File.Copy("/bin/sleep", copy);
            Process.Start("chmod", "+x " + copy).WaitForExit();
            Process first = Process.Start(new ProcessStartInfo(copy, "60") { UseShellExecute = false });
            Process second = Process.Start(new ProcessStartInfo(copy, "60") { UseShellExecute = false });
            Process other = Process.Start(new ProcessStartInfo("sleep", "60") { UseShellExecute = false });
            // Waits until the copies are visible to ProcessManager by name.
            UpdateServer.Wait(() => ProcessManager.CheckForApplicationByName(name));

            Assert.True(ProcessManager.KillProcessByName(name));
            UpdateServer.Wait(() => first.HasExited || second.HasExited);
            // KillProcessByName must end one of the two copies, not both.
            Assert.False(first.HasExited && second.HasExited);

            ProcessManager.KillAllProcessByName(name);
            // KillAllProcessByName ends both copies, while the plain sleep keeps running.
            UpdateServer.Wait(() => first.HasExited && second.HasExited);
            Assert.False(other.HasExited);
            other.Kill();
            File.Delete(copy);

            // The file is already deleted; the test passes only if StartProcess lets no exception
            // out.
            ProcessManager.StartProcess(copy);
        }
    }
}
