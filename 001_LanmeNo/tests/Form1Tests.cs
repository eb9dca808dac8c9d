/*
 * Runs Form1 against a scratch tree under /tmp and the in-process CloudScan service, then checks
 * that files and processes whose MD5 is on the threat list are acted on while others are left
 * alone. One Form1 is built by the static initializer, after the tree is wiped and the service
 * started on port 18931, so every test shares it. Write adds a file's hash to the threat list,
 * which the service rereads on each request. Until polls while pumping the Windows Forms message
 * queue.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net.NetworkInformation;
using System.Reflection;
using System.Security.Cryptography;
using System.Threading;
using System.Windows.Forms;
using LanmeNo;
using Xunit;

// This project's App.config points Form1 at Home/watched and at the cloud stand-in.
public class Form1Tests
{
    const string Home = "/tmp/lanmeno-tests";
    static readonly string Threats = Path.Combine(Home, "threats.txt");
    /// <summary>
    /// Declared after Threats because static initializers run in textual order and Start reads
    /// Threats.
    /// </summary>
    static readonly Form1 form = Start();

    static Form1 Start()
    {
        // Wiping the tree also empties the threat list, so hashes from an earlier run are not
        // listed.
        if (Directory.Exists(Home)) Directory.Delete(Home, true);
        Directory.CreateDirectory(Path.Combine(Home, "watched", "sub"));
        CloudScan.Program.Start(18931, Threats);
        return new Form1();
    }

    // Writes the bytes with a unique tail, so that nothing else has their hash.
    static string Write(string path, byte[] bytes, bool listed)
    {
        bytes = bytes.Concat(Guid.NewGuid().ToByteArray()).ToArray();
        File.WriteAllBytes(path, bytes);
        // BitConverter gives "A1-B2-..."; dropping dashes and lowercasing yields "a1b2...", the
        // form the service compares each line against.
        if (listed) File.AppendAllText(Threats, BitConverter.ToString(MD5.Create().ComputeHash(bytes)).Replace("-", "").ToLower() + "\n");
        // Execute permission lets the process test launch these copies directly.
        Process.Start("chmod", "+x " + path).WaitForExit();
        return path;
    }

    static bool Until(Func<bool> done)
    {
        // Up to 100 tries of 100 ms, about 10 s, then one last check gives the result.
        for (int i = 0; i < 100 && !done(); i++) { Application.DoEvents(); Thread.Sleep(100); }
        return done();
    }

    /// <summary>
    /// GetField returns null if the field is renamed, and GetValue then throws
    /// NullReferenceException.
    /// </summary>
    static NotifyIcon Icon(Form1 form) => (NotifyIcon)typeof(Form1).GetField("notifyIcon1", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);

    [Fact]
    public void NewListedExeBecomesVirusAndOthersStay()
    {
        // bad.exe is a byte copy of bad.txt, so both share one listed hash; only the .exe is
        // expected to be renamed to .virus.
        string sameHashText = Write(Path.Combine(Home, "watched", "bad.txt"), new byte[0], true);
        string listed = Path.Combine(Home, "watched", "bad.exe");
        File.Copy(sameHashText, listed);
        string unlisted = Write(Path.Combine(Home, "watched", "sub", "good.exe"), new byte[0], false);

        Assert.True(Until(() => File.Exists(Path.ChangeExtension(listed, ".virus"))));
        Thread.Sleep(500);
        Assert.False(File.Exists(listed));
        Assert.True(File.Exists(sameHashText) && File.Exists(unlisted));
        Assert.Equal("Threat Detected >> " + listed, Icon(form).BalloonTipText);

        string held = Path.Combine(Home, "watched", "HELD.EXE");
        using (var writer = File.Create(held))
        {
            // Write with an empty array leaves just the 16-byte Guid tail, so these 16 bytes are
            // the whole listed file; the upper-case name and open handle test case-insensitive
            // matching and a file still being written.
            writer.Write(File.ReadAllBytes(Write(Path.Combine(Home, "held"), new byte[0], true)), 0, 16);
            Thread.Sleep(500);
        }
        Assert.True(Until(() => File.Exists(Path.ChangeExtension(held, ".virus"))));
    }

    [Fact]
    public void ListedProcessIsKilledWithItsChildAndUnlistedRunsOn()
    {
        string shell = Write(Path.Combine(Home, "shell.exe"), File.ReadAllBytes("/bin/sh"), true);
        string childPid = Path.Combine(Home, "child.pid");
        var unlisted = Process.Start(Write(Path.Combine(Home, "sleeper.exe"), File.ReadAllBytes("/bin/sleep"), false), "30");
        var listed = Process.Start(shell, "-c \"sleep 30 & echo $! > " + childPid + "; wait\"");
        try
        {
            // The trailing newline shows echo finished, so the pid is complete.
            Assert.True(Until(() => File.Exists(childPid) && File.ReadAllText(childPid).EndsWith("\n")));
            string child = "/proc/" + File.ReadAllText(childPid).Trim() + "/stat";
            // Unkilled, the shell would wait 30 s for its child, so exiting within 10 s shows it
            // was killed.
            Assert.True(listed.WaitForExit(10000));
            // A zombie (state Z) has died but is not yet reaped, so it also counts as killed.
            Assert.True(Until(() => !File.Exists(child) || File.ReadAllText(child).Contains(") Z ")));
            Assert.True(Until(() => File.Exists(Path.ChangeExtension(shell, ".virus"))));
            Assert.False(unlisted.HasExited);
        }
        finally
        {
            if (!unlisted.HasExited) unlisted.Kill();
            if (!listed.HasExited) listed.Kill();
        }
    }

    [Fact]
    public void NetworkStateShowsInTrayText()
    {
        // NetworkAvailabilityEventArgs has no public constructor, so reflection builds one with
        // availability false.
        form.NetworkAvailabilityChanged(null, (NetworkAvailabilityEventArgs)Activator.CreateInstance(typeof(NetworkAvailabilityEventArgs), BindingFlags.NonPublic | BindingFlags.Instance, null, new object[] { false }, null));
        Assert.Equal("Alvivik Real Time Protection [Not Connected]", Icon(form).Text);
    }

    [Fact]
    public void ExitRemovesTheTrayIconAndEndsTheProgram()
    {
        // A second Form1 is run and exited so the shared form stays alive for the other tests.
        var other = new Form1();
        var click = new System.Windows.Forms.Timer { Interval = 200 };
        click.Tick += (s, e) => { click.Stop(); other.contextMenu.MenuItems[0].PerformClick(); };
        click.Start();
        Application.Run(other);
        Assert.Null(Icon(other).Site);
    }
}
