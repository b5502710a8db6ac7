/*
 * Tests drive the service pack form against a per-test registry key and a temporary install
 * folder, then check the files, the install log and the message box texts that each action leaves
 * behind. Each test first writes the Setup key and the files it needs, then opens the form and
 * reads its private controls by reflection. Where a test presses a button, a timer closes each
 * message box and records its text, so the click handler can run to its end. Dispose removes the
 * key and the folder after every test.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Microsoft.Win32;
using RPSServicePack;
using Xunit;

// Runs the service pack form under Mono's registry emulation and a temporary install folder.
// Message boxes are answered OK by a timer so that the handlers run to their end.
public class ServicePackTests : IDisposable
{
    /// <summary>
    /// The folder name gets a fresh GUID, and xUnit builds a new instance for each test, so no two
    /// tests share files.
    /// </summary>
    readonly string root = Path.Combine(Path.GetTempPath(), "rpssp" + Guid.NewGuid().ToString("N"));
    readonly string bin;
    /// <summary>
    /// Message box texts in the order the timer in Click closed them; the tests compare this list
    /// with the expected messages.
    /// </summary>
    readonly List<string> messages = new List<string>();

    public ServicePackTests()
    {
        // The binaries go under root/RAMV/Bin, and the log the form writes is read from root/Logs,
        // so both folders must exist before the form opens.
        bin = Path.Combine(root, "RAMV", "Bin");
        Directory.CreateDirectory(bin);
        Directory.CreateDirectory(Path.Combine(root, "Logs"));
    }

    public void Dispose()
    {
        // Passing false means no exception is thrown when a test never created the key.
        Registry.LocalMachine.DeleteSubKeyTree(@"SOFTWARE\Ixdalin\RPS\Setup", false);
        Directory.Delete(root, true);
    }

    void SetKey(string version, string code)
    {
        var key = Registry.LocalMachine.CreateSubKey(@"SOFTWARE\Ixdalin\RPS\Setup");
        // The stored path uses backslashes, while the tests themselves build paths from root with
        // the platform separator.
        key.SetValue("RPSPath", root.Replace('/', '\\'));
        // A null version removes the VERSION value, and false keeps DeleteValue quiet if it is
        // already absent; LoadWithoutVersionDisablesBothButtons relies on this.
        if (version != null) key.SetValue("VERSION", version); else key.DeleteValue("VERSION", false);
        key.SetValue("Code", code);
        key.Close();
    }

    void Write(string name, string text) { File.WriteAllText(Path.Combine(bin, name), text); }
    string Read(string name) { return File.ReadAllText(Path.Combine(bin, name)); }

    /// <summary>
    /// Lays down the installed state: current files with "new" content and 610 copies holding the
    /// "old" ones.
    /// </summary>
    void InstalledSP1()
    {
        Write("RAMVMain.exe", "new exe"); Write("RAMVMain610.exe", "old exe");
        Write("NET_ViperLegacy.dll", "new dll"); Write("NET_ViperLegacy610.dll", "old dll");
    }

    static T Field<T>(Form form, string name)
    {
        // GetField returns null for an unknown name, so a mistyped control name ends in a
        // NullReferenceException here.
        return (T)form.GetType().GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
    }

    ServicePack Open()
    {
        var form = new ServicePack();
        form.Show();
        // Processes pending window messages before any assertion reads the controls.
        Application.DoEvents();
        return form;
    }

    /// <summary>
    /// PerformClick does not return while the handler shows a modal message box, but the modal loop
    /// still dispatches timer ticks. Each tick finds one box by its type name, saves its private
    /// text and closes it. A second box is closed on a later tick, 50 ms apart.
    /// </summary>
    void Click(ServicePack form, string button)
    {
        var timer = new Timer { Interval = 50 };
        timer.Tick += (s, e) =>
        {
            foreach (Form f in Application.OpenForms)
                if (f.GetType().Name == "MessageBoxForm")
                {
                    messages.Add((string)f.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(f));
                    f.Close();
                    break;
                }
        };
        timer.Start();
        Field<Button>(form, button).PerformClick();
        // The timer is stopped only after the handler and all of its boxes are done.
        timer.Stop();
    }

    [Fact]
    public void LoadShowsLiteSP1AndUninstallWhenTheFourFilesAreThere()
    {
        // Code "L1" with all four files present is expected to add "LITE SP1" to the version and
        // to offer only the uninstall button.
        SetKey("6.10.001", "L1");
        InstalledSP1();
        var form = Open();
        Assert.Equal("6.10.001 LITE SP1", Field<Label>(form, "lblRPSVER").Text);
        Assert.True(Field<Button>(form, "btnrevertservicepack").Visible);
        Assert.False(Field<Button>(form, "btnservicepack").Visible);
        form.Close();
    }

    [Fact]
    public void LoadShowsInstallWhenNotYetInstalled()
    {
        // Code "F1" with no 610 copies is expected to show the bare version and offer install.
        SetKey("6.10.001", "F1");
        Write("RAMVMain.exe", "exe"); Write("NET_ViperLegacy.dll", "dll");
        var form = Open();
        Assert.Equal("6.10.001", Field<Label>(form, "lblRPSVER").Text);
        Assert.True(Field<Button>(form, "btnservicepack").Visible);
        Assert.False(Field<Button>(form, "btnrevertservicepack").Visible);
        form.Close();
    }

    [Fact]
    public void LoadWithoutVersionDisablesBothButtons()
    {
        SetKey(null, "L1");
        var form = Open();
        Assert.Equal("No RPS installed", Field<Label>(form, "lblRPSVER").Text);
        Assert.False(Field<Button>(form, "btnservicepack").Enabled);
        Assert.False(Field<Button>(form, "btnrevertservicepack").Enabled);
        form.Close();
    }

    static byte[] Resource(string name)
    {
        // Embedded resources are named with the "RPS_6_10_ServicePack." prefix followed by the
        // file name.
        using (var stream = typeof(ServicePack).Assembly.GetManifestResourceStream("RPS_6_10_ServicePack." + name))
        using (var copy = new MemoryStream())
        {
            stream.CopyTo(copy);
            return copy.ToArray();
        }
    }

    [Fact]
    public void InstallKeepsTheOriginalsAsBackupsWritesTheEmbeddedFilesAndLogs()
    {
        SetKey("6.10.001", "");
        Write("RAMVMain.exe", "old exe"); Write("NET_ViperLegacy.dll", "old dll");
        var form = Open();
        Click(form, "btnservicepack");
        Assert.Equal("old exe", Read("RAMVMain610.exe"));
        Assert.Equal("old dll", Read("NET_ViperLegacy610.dll"));
        Assert.Equal(Resource("RAMVMain.exe"), File.ReadAllBytes(Path.Combine(bin, "RAMVMain.exe")));
        Assert.Equal(Resource("NET_ViperLegacy.dll"), File.ReadAllBytes(Path.Combine(bin, "NET_ViperLegacy.dll")));
        Assert.Contains("RPS 6.10SP1 Installed Successfully.", File.ReadAllText(Path.Combine(root, "Logs", "RPSInstallation.Log")));
        Assert.Equal(new[] { "RPS 6.10 Service Pack 1 installed successfully." }, messages);
        Assert.False(form.Visible);
    }

    [Fact]
    public void InstallWithoutTheDllPutsTheExeBack()
    {
        SetKey("6.10.001", "");
        // With the dll missing, the failed install must leave the folder as it was: the old exe
        // back in place and no 610 copy.
        Write("RAMVMain.exe", "old exe");
        var form = Open();
        Click(form, "btnservicepack");
        Assert.Equal("old exe", Read("RAMVMain.exe"));
        Assert.Equal(new[] { "RAMVMain.exe" }, Array.ConvertAll(Directory.GetFiles(bin), Path.GetFileName));
        Assert.StartsWith("A problem occurred and the install process will be cancelled.", Assert.Single(messages));
    }

    [Fact]
    public void InstallAfterAPartialRunKeepsTheOnlyOriginalExe()
    {
        SetKey("6.10.001", "");
        // A 610 exe copy from an earlier run but no current exe; the install must not replace that
        // copy.
        Write("RAMVMain610.exe", "old exe"); Write("NET_ViperLegacy.dll", "old dll");
        var form = Open();
        Click(form, "btnservicepack");
        Assert.Equal("old exe", Read("RAMVMain610.exe"));
        Assert.Equal(new[] { "RPS 6.10 Service Pack 1 installed successfully." }, messages);
    }

    [Fact]
    public void UninstallRestoresTheOriginalsAndLogs()
    {
        SetKey("6.10.001", "");
        InstalledSP1();
        var form = Open();
        Click(form, "btnrevertservicepack");
        Assert.Equal("old exe", Read("RAMVMain.exe"));
        Assert.Equal("old dll", Read("NET_ViperLegacy.dll"));
        Assert.False(File.Exists(Path.Combine(bin, "RAMVMain610.exe")));
        // No NET_ViperLegacyBackup.dll may remain after a successful uninstall.
        Assert.False(File.Exists(Path.Combine(bin, "NET_ViperLegacyBackup.dll")));
        Assert.Contains("RPS 6.10SP1 removed Successfully.", File.ReadAllText(Path.Combine(root, "Logs", "RPSInstallation.Log")));
        Assert.Equal(new[] { "RPS 6.10 Service Pack 1 Uninstalled successfully." }, messages);
        Assert.False(form.Visible);
    }

    [Fact]
    public void UninstallWithALeftoverDllCopyKeepsTheDllAndLogsNothing()
    {
        SetKey("6.10.001", "");
        InstalledSP1();
        // A stale dll backup makes the uninstall fail; both dll files keep their contents and no
        // log file is created.
        Write("NET_ViperLegacyBackup.dll", "left over");
        var form = Open();
        Click(form, "btnrevertservicepack");
        Assert.Equal("new dll", Read("NET_ViperLegacy.dll"));
        Assert.Equal("old dll", Read("NET_ViperLegacy610.dll"));
        Assert.False(File.Exists(Path.Combine(root, "Logs", "RPSInstallation.Log")));
        Assert.StartsWith("A problem occurred and the uninstall process will be cancelled.", Assert.Single(messages));
    }

    [Fact]
    public void UninstallWithALeftoverDllCopyPutsTheServicePackExeBack()
    {
        SetKey("6.10.001", "");
        InstalledSP1();
        Write("NET_ViperLegacyBackup.dll", "left over");
        var form = Open();
        Click(form, "btnrevertservicepack");
        // After that failure the service pack exe is back in RAMVMain.exe and no
        // RAMVMainBackup.exe is left.
        Assert.Equal("new exe", Read("RAMVMain.exe"));
        Assert.Equal("old exe", Read("RAMVMain610.exe"));
        Assert.False(File.Exists(Path.Combine(bin, "RAMVMainBackup.exe")));
    }

    [Fact]
    public void CancelClosesTheWindow()
    {
        SetKey("6.10.001", "");
        var form = Open();
        // Cancel disposes the form without showing any message box.
        Click(form, "btncancel");
        Assert.True(form.IsDisposed);
        Assert.Empty(messages);
    }
}
