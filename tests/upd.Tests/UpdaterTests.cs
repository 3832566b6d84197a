/*
 * Tests drive the updater form form1 against two version files: an installed ver.xml in the
 * runner's folder and an offered one in its uphl116 subfolder. A FileServer fixture runs
 * WebServices.exe under mono and serves new copies of the files over HTTP. Each test builds the
 * offer, clicks buttons, and pumps Windows Forms messages until the form closes, while a timer
 * records and closes every message box. All tests share the runner's folder, one fixed port and
 * the persisted df setting, so parallel runs are switched off and each test resets the setting.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using upd.My;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace upd.Tests {
    /// <summary>
    /// The web-service stand-in serving a folder of new files, on a port of its own.
    /// </summary>
    public sealed class FileServer : IDisposable {
        /// <summary>
        /// A fresh folder name per fixture, so files from one run never show up in another.
        /// </summary>
        public readonly string Folder = Path.Combine(Path.GetTempPath(), "files" + Guid.NewGuid().ToString("N"));
        public const string Url = "http://127.0.0.1:8766/files/";
        readonly Process server;

        public FileServer() {
            Directory.CreateDirectory(Folder);
            // The served files hold "new " plus their name, which the install tests compare
            // against.
            File.WriteAllText(Path.Combine(Folder, "ver.xml"), "<up bb=\"2.0\" />");
            foreach (var name in new[] { "a.dll", "b.dll", "c.dll" })
                File.WriteAllText(Path.Combine(Folder, name), "new " + name);
            // The port given here must match the one in Url.
            server = Process.Start(new ProcessStartInfo("mono", "\"" + Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WebServices.exe") + "\" 8766 \"" + Folder + "\" /dev/null") {
                UseShellExecute = false, RedirectStandardOutput = true
            });
            // Blocks until the server writes its first line, so no test requests a file before
            // then.
            server.StandardOutput.ReadLine();
        }

        public void Dispose() {
            server.Kill();
            // Waits for the killed process to end, as the next fixture starts a server on the same
            // fixed port.
            server.WaitForExit();
        }
    }

    /// <summary>
    /// The updater in the folder it runs from (the runner's, here), with an installed ver.xml
    /// and the offered uphl116\ver.xml that the add-in writes.
    /// </summary>
    public class UpdaterTests : IClassFixture<FileServer>, IDisposable {
        static readonly string Home = Application.StartupPath;
        static readonly string Offered = Path.Combine(Home, "uphl116");

        public UpdaterTests() {
            Directory.CreateDirectory(Offered);
            // Installed: version 1.0 with a.dll at 1.0 and b.dll at 2.0. Against the offer (a 2.0,
            // b 2.0, c 1.0), a.dll is newer, c.dll is not installed at all, and b.dll is the same,
            // so only a.dll and c.dll are expected to download.
            File.WriteAllText(Path.Combine(Home, "ver.xml"),
                "<up bb=\"1.0\" sm=\"old\"><cn name=\"a.dll\" bb=\"1.0\" /><cn name=\"b.dll\" bb=\"2.0\" /></up>");
            // The setting persists across runs, so it is reset before each test.
            MySettingsProperty.Settings.df = false;
        }

        public void Dispose() {
            if (Directory.Exists(Offered)) Directory.Delete(Offered, true);
            // File.Delete does not throw for a file that is absent, so tests that installed
            // nothing clean up the same way.
            foreach (var name in new[] { "ver.xml", "verbak.xml", "a.dll", "b.dll", "c.dll" })
                File.Delete(Path.Combine(Home, name));
            MySettingsProperty.Settings.df = false;
            MySettingsProperty.Settings.Save();
        }

        /// <summary>
        /// A test can point c.dll's url at a name the server lacks, so that its download fails.
        /// </summary>
        static void Offer(string c = "c.dll") {
            File.WriteAllText(Path.Combine(Offered, "ver.xml"), "<up bb=\"2.0\" sm=\"新版本说明\">"
                + "<cn name=\"a.dll\" bb=\"2.0\" size=\"1\" url=\"" + FileServer.Url + "a.dll\" />"
                + "<cn name=\"b.dll\" bb=\"2.0\" size=\"1\" url=\"" + FileServer.Url + "b.dll\" />"
                + "<cn name=\"c.dll\" bb=\"1.0\" size=\"1\" url=\"" + FileServer.Url + c + "\" /></up>");
        }

        /// <summary>
        /// Reaches form1's non-public instance methods by reflection.
        /// </summary>
        static object Call(form1 f, string method, params object[] args) =>
            typeof(form1).GetMethod(method, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(f, args);

        /// <summary>
        /// Pumps the form's messages until it closes; message boxes are answered and their texts
        /// returned.
        /// </summary>
        static List<string> RunUntilClosed(form1 f) => Answer(() => { }, () => f.IsDisposed);

        /// <summary>
        /// Runs the action and pumps messages until done, answering message boxes as above.
        /// </summary>
        static List<string> Answer(Action act, Func<bool> done) {
            var said = new List<string>();
            // Uses Mono's Windows Forms, where a message box is a form of this nested type that
            // keeps its text in a private field.
            var text = Type.GetType("System.Windows.Forms.MessageBox+MessageBoxForm, System.Windows.Forms")
                .GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance);
            var timer = new Timer { Interval = 50 };
            // MessageBox.Show blocks inside act() or the pump loop, but it keeps dispatching timer
            // ticks, so every 50 ms any visible box is read and closed and the blocked call
            // returns.
            timer.Tick += (s, e) => {
                foreach (var box in Application.OpenForms.Cast<Form>().Where(b => b.GetType() == text.DeclaringType && b.Visible).ToList()) {
                    said.Add((string)text.GetValue(box));
                    box.Close();
                }
            };
            timer.Start();
            act();
            // After 60 seconds the loop simply stops; a form that is still open then fails the
            // test's own assertions.
            var until = DateTime.Now.AddSeconds(60);
            while (!done() && DateTime.Now < until) Application.DoEvents();
            timer.Dispose();
            return said;
        }

        [Fact]
        public void StartShowsTheOfferedSummaryAndWhatTheButtonWillDo() {
            Offer();
            var f = new form1();
            f.Show();
            // With the setting off, the summary comes from the offered file and the button shows
            // its download text.
            Assert.Equal(new[] { "新版本说明", "下载更新" }, new[] { f.TextBox1.Text, f.Button1.Text });
            f.Close();
            MySettingsProperty.Settings.df = true;
            f = new form1();
            f.Show();
            // With the setting on, the files count as already downloaded, so the same button shows
            // a different text.
            Assert.Equal("安装更新", f.Button1.Text);
            f.Button2.PerformClick();
            Assert.True(f.IsDisposed);
            // Closing with the second button leaves the offer in place for the next start.
            Assert.True(File.Exists(Path.Combine(Offered, "ver.xml")));
        }

        [Fact]
        public void NewerFilesAreDownloadedAndInstalled() {
            Offer();
            var f = new form1();
            f.Show();
            f.Button1.PerformClick();
            var said = RunUntilClosed(f);
            Assert.Equal(new[] { "已成功安装更新" }, said);
            Assert.Equal("new a.dll", File.ReadAllText(Path.Combine(Home, "a.dll")));
            Assert.Equal("new c.dll", File.ReadAllText(Path.Combine(Home, "c.dll")));
            // b.dll is absent because its offered version equals the installed one, so it is never
            // fetched.
            Assert.False(File.Exists(Path.Combine(Home, "b.dll")));
            Assert.Contains("bb=\"2.0\"", File.ReadAllText(Path.Combine(Home, "ver.xml")));
            // The previous version file is kept as verbak.xml.
            Assert.Contains("bb=\"1.0\"", File.ReadAllText(Path.Combine(Home, "verbak.xml")));
            Assert.False(Directory.Exists(Offered));
            Assert.False(MySettingsProperty.Settings.df);
        }

        [Fact]
        public void FilesDownloadedBeforeAreInstalledAtTheNextStart() {
            Offer();
            // Stands in for a download finished at an earlier start; the test then expects the
            // install to take c.dll from the update folder.
            File.WriteAllText(Path.Combine(Offered, "c.dll"), "new c.dll");
            MySettingsProperty.Settings.df = true;
            var f = new form1();
            f.Show();
            f.Button1.PerformClick();
            Assert.Equal(new[] { "已成功安装更新" }, RunUntilClosed(f));
            Assert.Equal("new c.dll", File.ReadAllText(Path.Combine(Home, "c.dll")));
            Assert.Contains("bb=\"2.0\"", File.ReadAllText(Path.Combine(Home, "ver.xml")));
            Assert.Contains("bb=\"1.0\"", File.ReadAllText(Path.Combine(Home, "verbak.xml")));
            Assert.False(Directory.Exists(Offered));
            Assert.False(MySettingsProperty.Settings.df);
        }

        [Fact]
        public void AFailedDownloadRemovesTheOfferAndCloses() {
            Offer("missing.dll");
            var f = new form1();
            f.Show();
            f.Button1.PerformClick();
            // One failed file aborts the whole update: a single message, the offer removed, and
            // the installed version left at 1.0.
            Assert.Equal(new[] { "下载时出错错误2" }, RunUntilClosed(f));
            Assert.False(Directory.Exists(Offered));
            Assert.False(MySettingsProperty.Settings.df);
            Assert.Contains("bb=\"1.0\"", File.ReadAllText(Path.Combine(Home, "ver.xml")));
        }

        [Fact]
        public void AMissingOfferIsReportedAndNotDownloaded() {
            var f = new form1();
            // The box appears while Show runs; the timer closes it during that call, so the pump
            // has nothing left to wait for.
            Assert.Equal(new[] { "更新时出现错误" }, Answer(f.Show, () => true));
            Assert.False(f.Button1.Enabled);
            f.Close();
        }

        [Fact]
        public void DownloadsStayInsideTheUpdateFolder() {
            Offer();
            var f = new form1();
            f.Show();
            // A relative name that climbs out of the update folder gives false and writes nothing
            // to the runner's folder.
            Assert.False((bool)Call(f, "DownloadFile", FileServer.Url + "a.dll", "../a.dll"));
            Assert.False(File.Exists(Path.Combine(Home, "a.dll")));
            Assert.True((bool)Call(f, "DownloadFile", FileServer.Url + "a.dll", "a.dll"));
            Assert.Equal("new a.dll", File.ReadAllText(Path.Combine(Offered, "a.dll")));
        }

        [Fact]
        public void VersionFilesAreReadWithEachFile() {
            Offer();
            var f = new form1();
            // The version file can be read without showing the form.
            var read = (form1.UpdateInfo)Call(f, "ReadVersionFile", Path.Combine(Offered, "ver.xml"));
            Assert.Equal(new[] { "", "2.0", "新版本说明" }, new[] { read.error, read.version, read.summary });
            Assert.Equal(new[] { "a.dll", "b.dll", "c.dll" }, read.files.Select(b => b.name));
            Assert.Equal(new[] { "2.0", "2.0", "1.0" }, read.files.Select(b => b.version));
            Assert.Equal(FileServer.Url + "c.dll", read.files[2].url);
            // A missing file gives a non-empty error text instead of an exception.
            Assert.NotEqual("", ((form1.UpdateInfo)Call(f, "ReadVersionFile", Path.Combine(Offered, "none.xml"))).error);
        }
    }
}
