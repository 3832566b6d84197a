/*
 * Runs an updater window that compares the local ver.xml with the one in the uphl116 folder under
 * the startup path, downloads the listed files whose version is newer, and copies that folder over
 * the program folder. Load reads both version files. Button1 then either starts the download or,
 * when the saved df setting says a download already finished, goes straight to Install. The
 * BackgroundWorker fetches each queued file while ProgressChanged reads the shared byte counters,
 * and completion either aborts or calls Install. Install runs a 100-tick timer that backs up
 * ver.xml, copies the folder at tick 60 and closes at tick 100.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Windows.Forms;
using System.Xml;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.FileIO;
using upd.My;

namespace upd {
    public partial class form1 : System.Windows.Forms.Form {
        /// <summary>
        /// Parsed from uphl116\ver.xml; its file list decides what gets downloaded.
        /// </summary>
        private UpdateInfo offered;
        /// <summary>
        /// Parsed from the local ver.xml; an offered file is skipped when an entry here has the
        /// same name and an equal or higher version.
        /// </summary>
        private UpdateInfo installed;
        /// <summary>
        /// Built by StartDownload, one entry per file to fetch; stays null when nothing needs
        /// downloading, which DoWork treats as nothing to do.
        /// </summary>
        private Download[] downloads;
        /// <summary>
        /// downloadedKb sums the rounded kilobytes of finished files and bytesRead counts bytes of
        /// the current file. Both are written on the worker thread and read by ProgressChanged on
        /// the UI thread.
        /// </summary>
        private long downloadedKb;
        /// <summary>
        /// Set once both attempts for any file fail, and stays set for the rest of the run.
        /// </summary>
        private bool downloadFailed;
        private double bytesRead;
        /// <summary>
        /// Counts Timer1 ticks during install and doubles as the progress value against a maximum
        /// of 100.
        /// </summary>
        private short installTicks;
        private string updateFolder;
        /// <summary>
        /// Either ReadVersionFile call can set this and nothing resets it, so a failure in either
        /// file disables the download button.
        /// </summary>
        private bool versionFileFailed;

        public form1() {
            this.Load += form1_Load;
            this.downloadedKb = 0L;
            this.downloadFailed = false;
            this.bytesRead = 0.0;
            this.InitializeComponent();
        }

        /// <summary>
        /// df persists across runs: true means an earlier download completed but installing did not
        /// finish, so the files are already in uphl116.
        /// </summary>
        private void Button1_Click(object sender, EventArgs e) {
            if (!MySettingsProperty.Settings.df) {
                this.StartDownload();
            }
            else {
                this.Install();
            }
        }

        private void StartDownload() {
            bool upToDate;
            long totalKb = 0L;
            short i = -1;
            foreach (UpdateFile f in this.offered.files) {
                upToDate = false;
                foreach (UpdateFile have in this.installed.files) {
                    // Val reads the leading number, so installed "2" against offered "1.5" gives 2
                    // >= 1.5 and the file is skipped. A name absent locally always queues the
                    // file.
                    if (f.name == have.name & (Conversion.Val(have.version) >= Conversion.Val(f.version))) {
                        upToDate = true;
                        break;
                    }
                }
                // Example: offered sizes 300 and 200 with the first up to date give totalKb 200
                // and a one-element downloads array.
                if (!upToDate) {
                    totalKb = totalKb + f.size;
                    i = (short)(i + 1);
                    Array.Resize<Download>(ref this.downloads, i + 1);
                    this.downloads[i].url = f.url;
                    this.downloads[i].fileName = f.name;
                }
            }
            this.label1.Text = "下载更新……";
            this.Button1.Enabled = false;
            this.Button2.Enabled = false;
            this.updateFolder = Application.StartupPath + @"\uphl116";
            MyProject.Computer.FileSystem.CreateDirectory(this.updateFolder);
            this.label1.Text = "正在下载，请稍候（共计：" + totalKb.ToString() + "K）……";
            this.ProgressBar1.Maximum = (int)totalKb;
            // Runs DownloadWorker_DoWork on a pool thread; both buttons stay disabled until
            // completion.
            this.DownloadWorker.RunWorkerAsync();
        }

        private void DownloadWorker_DoWork(object sender, DoWorkEventArgs e) {
            if (this.downloads == null) return;
            this.downloadedKb = 0L;
            bool ok;
            // Each file gets two attempts. A second failure marks the run failed, but the loop
            // still tries the remaining files.
            foreach (Download d in this.downloads) {
                ok = this.DownloadFile(d.url, d.fileName);
                if (!ok) {
                    // Clears bytes from the failed attempt in case the retry returns before
                    // DownloadFile resets the counter.
                    this.bytesRead = 0.0;
                    ok = this.DownloadFile(d.url, d.fileName);
                    if (!ok) this.downloadFailed = true;
                }
                // Rounds per file, e.g. 1500 bytes adds 1.46, which rounds to 1 KB, so the running
                // total can drift from the declared sizes.
                this.downloadedKb = (long)Math.Round(this.downloadedKb + this.bytesRead / 1024.0);
                this.bytesRead = 0.0;
            }
        }

        private void DownloadWorker_ProgressChanged(object sender, ProgressChangedEventArgs e) {
            // The value can exceed Maximum when actual bytes outrun the declared sizes; the
            // exception is swallowed and the bar stops advancing.
            try { this.ProgressBar1.Value = (int)Math.Round(this.downloadedKb + this.bytesRead / 1024.0); }
            catch (Exception) { }
        }

        private void DownloadWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e) {
            this.updateFolder = Application.StartupPath + @"\uphl116";
            // Failure clears df so the next run starts with a download again, and deletes the
            // folder, including the offered ver.xml inside it.
            if (this.downloadFailed) {
                MySettingsProperty.Settings.df = false;
                MySettingsProperty.Settings.Save();
                try { MyProject.Computer.FileSystem.DeleteDirectory(this.updateFolder, DeleteDirectoryOption.DeleteAllContents); }
                catch (Exception) { }
                Interaction.MsgBox("下载时出错错误2", MsgBoxStyle.Critical, "错误");
                this.Close();
            }
            else {
                this.ProgressBar1.Value = this.ProgressBar1.Maximum;
                // Saving df before installing lets a later run go straight to Install if this one
                // is interrupted.
                MySettingsProperty.Settings.df = true;
                MySettingsProperty.Settings.Save();
                this.label1.Text = "下载回成";
                this.Install();
            }
        }

        private bool DownloadFile(string url, string fileName) {
            Stream source = null;
            FileStream target = null;
            try {
                // Normalised with exactly one trailing separator, so the prefix test below cannot
                // match a sibling folder such as uphl116x.
                string folder = Path.GetFullPath(Application.StartupPath + @"\uphl116").TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar;
                string path = Path.GetFullPath(Application.StartupPath + @"\uphl116\" + fileName);
                // Rejects names that resolve outside the folder, e.g. "..\ver.xml", or to the
                // folder itself. DoWork then retries once and marks the run failed.
                if (!path.StartsWith(folder, StringComparison.OrdinalIgnoreCase) || path.Length <= folder.Length) {
                    return false;
                }
                HttpWebRequest request = (HttpWebRequest)WebRequest.Create(url);
                HttpWebResponse response = (HttpWebResponse)request.GetResponse();
                source = response.GetResponseStream();
                target = new FileStream(path, FileMode.Create, FileAccess.Write);
                // Reads at most 1024 bytes per call. Each chunk reports a dummy percentage, since
                // ProgressChanged reads bytesRead directly.
                byte[] buffer = new byte[1025];
                int count = 0;
                this.bytesRead = 0.0;
                while (true) {
                    count = source.Read(buffer, 0, 1024);
                    if (count <= 0) {
                        break;
                    }
                    target.Write(buffer, 0, count);
                    this.bytesRead = this.bytesRead + count;
                    this.DownloadWorker.ReportProgress(0);
                }
            }
            catch (Exception) {
                // Any network or file error returns false; finally still closes whichever streams
                // were opened.
                return false;
            }
            finally {
                if (source != null) source.Close();
                if (target != null) target.Close();
            }
            return true;
        }

        private void Install() {
            this.updateFolder = Application.StartupPath + @"\uphl116";
            this.Button1.Text = "安装更新";
            this.label1.Text = "安装更新";
            // Each pass rescans running processes. Refusing any prompt or a scan error ends
            // Install with the buttons unchanged.
            if (!CloseSpreadsheetPrograms()) return;
            if (!CloseSpreadsheetPrograms()) return;
            if (!CloseSpreadsheetPrograms()) return;
            this.label1.Text = "正在安装更新，请稍候……";
            this.installTicks = 0;
            this.ProgressBar1.Maximum = 100;
            this.Button1.Enabled = false;
            this.Button2.Enabled = false;
            // From here Timer1_Tick drives the install.
            this.Timer1.Enabled = true;
        }

        private void Timer1_Tick(object sender, EventArgs e) {
            this.installTicks = (short)(this.installTicks + 1);
            // At tick 60 the current ver.xml is renamed to verbak.xml before the folder's files,
            // including the new ver.xml, overwrite the program folder.
            if (this.installTicks == 60) {
                this.BackUpVersionFile();
                // On a copy error the catch stops the timer, clears df and renames verbak.xml
                // back.
                try { MyProject.Computer.FileSystem.CopyDirectory(this.updateFolder, Application.StartupPath, true); }
                catch (Exception ex) { this.Timer1.Enabled = false; Interaction.MsgBox("安装时出现错误:" + ex.ToString(), MsgBoxStyle.Critical, "错误"); MySettingsProperty.Settings.df = false; MySettingsProperty.Settings.Save(); RestoreVersionFile(); Close(); this.Button1.Enabled = true; this.Button2.Enabled = true; }
                // The folder is removed after the copy step whether or not copying succeeded.
                try { MyProject.Computer.FileSystem.DeleteDirectory(this.updateFolder, DeleteDirectoryOption.DeleteAllContents); }
                catch (Exception) { }
            }
            this.ProgressBar1.Value = this.installTicks;
            // Reaching 100 ticks counts as success, and df is cleared so the next run offers a
            // fresh download.
            if (this.installTicks == 100) {
                this.Timer1.Enabled = false;
                Interaction.MsgBox("已成功安装更新", MsgBoxStyle.Information, "更新成功");
                MySettingsProperty.Settings.df = false;
                MySettingsProperty.Settings.Save();
                this.Close();
            }
        }

        private bool CloseSpreadsheetPrograms() {
            try {
                foreach (Process p in Process.GetProcesses()) {
                    // Only processes with a main window are checked, comparing lowercase names
                    // against "et" and "excel".
                    if (p.MainWindowHandle != IntPtr.Zero) {
                        if (p.ProcessName.ToLower() == "et") {
                            if (Interaction.MsgBox("发现 WPS 软件已启动，是否现在关闭它？\r（必须先关闭它才能继续安装）", MsgBoxStyle.YesNo | MsgBoxStyle.Information, "提示") == MsgBoxResult.Yes) {
                                // Kill ends the process at once, without letting it prompt to
                                // save.
                                p.Kill();
                                p.Close();
                            }
                            else {
                                return false;
                            }
                        }
                        if (p.ProcessName.ToLower() == "excel") {
                            if (Interaction.MsgBox("发现 EXCEL 软件已启动，是否现在关闭它？\r（必须先关闭它才能继续安装）", MsgBoxStyle.YesNo | MsgBoxStyle.Information, "提示") == MsgBoxResult.Yes) {
                                p.Kill();
                                p.Close();
                            }
                            else {
                                return false;
                            }
                        }
                    }
                }
            }
            catch (Exception) {
                return false;
            }
            return true;
        }

        private UpdateInfo ReadVersionFile(string fileName) {
            // error stays empty on success. On failure it holds the exception text, and any fields
            // read so far are kept.
            UpdateInfo info = default(UpdateInfo);
            info.error = "";
            XmlDocument document = new XmlDocument();
            // A null resolver stops Load from fetching external DTDs or entities referenced by the
            // file.
            document.XmlResolver = null;
            try { document.Load(fileName); }
            catch (Exception ex) { this.versionFileFailed = true; info.error = ex.ToString(); return info; }
            // Expected layout: root element up with attributes bb (version) and sm (summary), and
            // each child carrying bb, name, url and size.
            XmlNode xmlNode = document.SelectSingleNode("up");
            XmlNodeList children = xmlNode.ChildNodes;
            try {
                XmlElement element = (XmlElement)xmlNode;
                info.version = element.GetAttribute("bb");
                info.summary = element.GetAttribute("sm");
                short i = 0;
                foreach (XmlNode child in children) {
                    Array.Resize(ref info.files, i + 1);
                    // A non-element child, such as an XML comment, fails this cast and ends
                    // parsing with versionFileFailed set.
                    element = (XmlElement)child;
                    info.files[i].version = element.GetAttribute("bb");
                    info.files[i].name = element.GetAttribute("name");
                    info.files[i].url = element.GetAttribute("url");
                    // Val takes the leading number, so "12K" gives 12 and a non-numeric size gives
                    // 0.
                    info.files[i].size = (long)Math.Round(Conversion.Val(element.GetAttribute("size")));
                    i = (short)(i + 1);
                }
            }
            catch (Exception ex) {
                this.versionFileFailed = true;
                info.error = ex.ToString();
            }
            return info;
        }

        private void form1_Load(object sender, EventArgs e) {
            // Must be true before RunWorkerAsync, or ReportProgress throws.
            this.DownloadWorker.WorkerReportsProgress = true;
            this.installed = this.ReadVersionFile(Application.StartupPath + @"\ver.xml");
            this.offered = this.ReadVersionFile(Application.StartupPath + @"\uphl116\ver.xml");
            if (this.versionFileFailed) Interaction.MsgBox("更新时出现错误");
            this.TextBox1.Text = this.offered.summary;
            // When df is set, the install button is not disabled by versionFileFailed.
            if (!MySettingsProperty.Settings.df) {
                this.Button1.Text = "下载更新";
                this.Button1.Enabled = !this.versionFileFailed;
            }
            else {
                this.Button1.Text = "安装更新";
                this.label1.Text = "安装更新";
            }
        }

        private void Button2_Click(object sender, EventArgs e) {
            this.Close();
        }

        private void Button3_Click(object sender, EventArgs e) {
            foreach (Process p in Process.GetProcesses()) {
                if (p.ProcessName.ToLower() == "et") Interaction.MsgBox(p.ProcessName);
                if (p.ProcessName.ToLower() == "excel") Interaction.MsgBox(p.ProcessName);
            }
        }

        private void Button3_Click_1(object sender, EventArgs e) {
            this.BackUpVersionFile();
        }

        private void Button4_Click(object sender, EventArgs e) {
            this.RestoreVersionFile();
        }

        /// <summary>
        /// The old backup goes to the recycle bin. Errors in either step are ignored, so a missing
        /// ver.xml leaves no backup.
        /// </summary>
        private void BackUpVersionFile() {
            try { MyProject.Computer.FileSystem.DeleteFile(Application.StartupPath + @"\verbak.xml", UIOption.OnlyErrorDialogs, RecycleOption.SendToRecycleBin, UICancelOption.DoNothing); }
            catch (Exception) { }
            try { Microsoft.VisualBasic.FileSystem.Rename(Application.StartupPath + @"\ver.xml", Application.StartupPath + @"\verbak.xml"); }
            catch (Exception) { }
        }

        /// <summary>
        /// Reverses the backup: removes the possibly replaced ver.xml and renames verbak.xml back
        /// into place.
        /// </summary>
        private void RestoreVersionFile() {
            try { MyProject.Computer.FileSystem.DeleteFile(Application.StartupPath + @"\ver.xml", UIOption.OnlyErrorDialogs, RecycleOption.SendToRecycleBin, UICancelOption.DoNothing); }
            catch (Exception) { }
            try { Microsoft.VisualBasic.FileSystem.Rename(Application.StartupPath + @"\verbak.xml", Application.StartupPath + @"\ver.xml"); }
            catch (Exception) { }
        }

        /// <summary>
        /// Result of ReadVersionFile; files stays null when the root element has no children.
        /// </summary>
        public struct UpdateInfo {
            public string error;
            public string version;
            public string summary;
            public UpdateFile[] files;
        }

        /// <summary>
        /// One child entry of a version file; size is read as a whole number and summed as
        /// kilobytes in StartDownload.
        /// </summary>
        public struct UpdateFile {
            public string name;
            public string version;
            public string url;
            public long size;
        }

        /// <summary>
        /// One queued fetch: the source URL and the name to save under uphl116.
        /// </summary>
        public struct Download {
            public string url;
            public string fileName;
        }
    }
}
