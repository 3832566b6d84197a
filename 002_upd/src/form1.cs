using System;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Runtime.CompilerServices;
using System.Windows.Forms;
using System.Xml;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using Microsoft.VisualBasic.FileIO;
using upd.My;

namespace upd {
    [DesignerGenerated()]
    public partial class form1 : System.Windows.Forms.Form {
        private bbh ubh;
        private bbh cbh;
        private ufn[] url;
        private long ddi;
        private bool ex;
        private double k;
        private short di;
        private string yfn;
        private bool tf;

        public form1() {
            this.Load += UP_Load;
            this.ddi = 0L;
            this.ex = false;
            this.k = 0.0;
            this.InitializeComponent();
        }

        private void Button1_Click(object sender, EventArgs e) {
            if (!MySettingsProperty.Settings.df) {
                this.dod();
            }
            else {
                this.setup();
            }
        }

        private void dod() {
            bool a;
            long yr = 0L;
            short i = -1;
            foreach (bbnz f in this.ubh.bbn) {
                a = false;
                foreach (bbnz i2 in this.cbh.bbn) {
                    if (Operators.CompareString(f.name, i2.name, false) == 0 & (Conversion.Val(i2.bb) >= Conversion.Val(f.bb))) {
                        a = true;
                        break;
                    }
                }
                if (!a) {
                    yr = yr + f.size;
                    i = (short)(i + 1);
                    Array.Resize<ufn>(ref this.url, i + 1);
                    this.url[i].url = f.url;
                    this.url[i].fnm = f.name;
                }
            }
            this.label1.Text = "下载更新……";
            this.Button1.Enabled = false;
            this.Button2.Enabled = false;
            this.yfn = Application.StartupPath + @"\uphl116";
            MyProject.Computer.FileSystem.CreateDirectory(this.yfn);
            this.label1.Text = "正在下载，请稍候（共计：" + yr.ToString() + "K）……";
            this.Ps.Maximum = (int)yr;
            this.upbak.RunWorkerAsync();
        }

        private void upbak_DoWork(object sender, DoWorkEventArgs e) {
            if (this.url == null) return;
            this.ddi = 0L;
            bool b;
            foreach (ufn i in this.url) {
                b = this.upd(i.url, i.fnm);
                if (!b) {
                    this.k = 0.0;
                    b = this.upd(i.url, i.fnm);
                    if (!b) this.ex = true;
                }
                this.ddi = (long)Math.Round(this.ddi + this.k / 1024.0);
                this.k = 0.0;
            }
        }

        private void upbak_ProgressChanged(object sender, ProgressChangedEventArgs e) {
            try { this.Ps.Value = (int)Math.Round(this.ddi + this.k / 1024.0); }
            catch (Exception ex) { ProjectData.SetProjectError(ex); Exception ex2 = ex; ProjectData.ClearProjectError(); }
        }

        private void upbak_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e) {
            this.yfn = Application.StartupPath + @"\uphl116";
            if (this.ex) {
                MySettingsProperty.Settings.df = false;
                MySettingsProperty.Settings.Save();
                MySettingsProperty.Settings.Save();
                try { MyProject.Computer.FileSystem.DeleteDirectory(this.yfn, DeleteDirectoryOption.DeleteAllContents); }
                catch (Exception ex) { ProjectData.SetProjectError(ex); Exception ex2 = ex; ProjectData.ClearProjectError(); }
                Interaction.MsgBox("下载时出错错误2", MsgBoxStyle.Critical, "错误");
                this.Close();
            }
            else {
                this.Ps.Value = this.Ps.Maximum;
                MySettingsProperty.Settings.df = true;
                MySettingsProperty.Settings.Save();
                this.label1.Text = "下载回成";
                this.setup();
            }
        }

        private bool upd(string url, string fnm) {
            bool a;
            Stream url1 = null;
            FileStream fnm1 = null;
            try {
                string ydir = Path.GetFullPath(Application.StartupPath + @"\uphl116").TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar;
                string yfn1 = Path.GetFullPath(Application.StartupPath + @"\uphl116\" + fnm);
                if (!yfn1.StartsWith(ydir, StringComparison.OrdinalIgnoreCase) || yfn1.Length <= ydir.Length) {
                    return false;
                }
                HttpWebRequest cs = (HttpWebRequest)WebRequest.Create(url);
                HttpWebResponse yfn = (HttpWebResponse)cs.GetResponse();
                url1 = yfn.GetResponseStream();
                fnm1 = new FileStream(yfn1, FileMode.Create, FileAccess.Write);
                int i = 1024;
                byte[] j = new byte[1025];
                int j2 = 0;
                this.k = 0.0;
                while (true) {
                    j2 = url1.Read(j, 0, i);
                    if (j2 <= 0) {
                        break;
                    }
                    fnm1.Write(j, 0, j2);
                    this.k = this.k + j2;
                    this.upbak.ReportProgress(0);
                }
            }
            catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                a = false;
                ProjectData.ClearProjectError();
                return a;
            }
            finally {
                if (url1 != null) url1.Close();
                if (fnm1 != null) fnm1.Close();
            }
            a = true;
            return a;
        }

        private void setup() {
            this.yfn = Application.StartupPath + @"\uphl116";
            this.Button1.Text = "安装更新";
            this.label1.Text = "安装更新";
            if (!clos()) return;
            if (!clos()) return;
            if (!clos()) return;
            this.label1.Text = "正在安装更新，请稍候……";
            this.di = 0;
            this.Ps.Maximum = 100;
            this.Button1.Enabled = false;
            this.Button2.Enabled = false;
            this.Timer1.Enabled = true;
        }

        [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
        private void Timer1_Tick(object sender, EventArgs e) {
            this.di = (short)(this.di + 1);
            if (this.di == 60) {
                this.rnma();
                try { MyProject.Computer.FileSystem.CopyDirectory(this.yfn, Application.StartupPath, true); }
                catch (Exception ex) { ProjectData.SetProjectError(ex); Exception ex2 = ex; this.Timer1.Enabled = false; Interaction.MsgBox("安装时出现错误:" + ex2.ToString(), MsgBoxStyle.Critical, "错误"); MySettingsProperty.Settings.df = false; MySettingsProperty.Settings.Save(); rnmb(); Close(); this.Button1.Enabled = true; this.Button2.Enabled = true; ProjectData.ClearProjectError(); }
                try { MyProject.Computer.FileSystem.DeleteDirectory(this.yfn, DeleteDirectoryOption.DeleteAllContents); }
                catch (Exception ex) { ProjectData.SetProjectError(ex); Exception ex2 = ex; ProjectData.ClearProjectError(); }
            }
            this.Ps.Value = (int)this.di;
            if (this.di == 100) {
                this.Timer1.Enabled = false;
                Interaction.MsgBox("已成功安装更新", MsgBoxStyle.Information, "更新成功");
                MySettingsProperty.Settings.df = false;
                MySettingsProperty.Settings.Save();
                this.Close();
            }
        }

        private bool clos() {
            bool b;
            try {
                Process[] ej = Process.GetProcesses();
                foreach (Process i in ej) {
                    if (Conversions.ToDouble(i.MainWindowHandle.ToString()) != 0.0) {
                        if (Operators.CompareString(i.ProcessName.ToLower(), "et", false) == 0) {
                            if (Interaction.MsgBox("发现 WPS 软件已启动，是否现在关闭它？\r（必须先关闭它才能继续安装）", MsgBoxStyle.YesNo | MsgBoxStyle.Information, "提示") == MsgBoxResult.Yes) {
                                i.Kill();
                                i.Close();
                            }
                            else {
                                b = false;
                                return b;
                            }
                        }
                        if (Operators.CompareString(i.ProcessName.ToLower(), "excel", false) == 0) {
                            if (Interaction.MsgBox("发现 EXCEL 软件已启动，是否现在关闭它？\r（必须先关闭它才能继续安装）", MsgBoxStyle.YesNo | MsgBoxStyle.Information, "提示") == MsgBoxResult.Yes) {
                                i.Kill();
                                i.Close();
                            }
                            else {
                                b = false;
                                return b;
                            }
                        }
                    }
                }
            }
            catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                b = false;
                ProjectData.ClearProjectError();
                return b;
            }
            b = true;
            return b;
        }

        private bbh updcn(string fn) {
            bbh b = default(bbh);
            b.err = "";
            XmlDocument ps = new XmlDocument();
            ps.XmlResolver = null;
            try { ps.Load(fn); }
            catch (Exception ex) { ProjectData.SetProjectError(ex); Exception ex2 = ex; this.tf = true; b.err = ex2.ToString(); ProjectData.ClearProjectError(); return b; }
            XmlNode xmlNode = ps.SelectSingleNode("up");
            XmlNodeList childNodes = xmlNode.ChildNodes;
            try {
                XmlElement en = (XmlElement)xmlNode;
                b.bb = en.GetAttribute("bb");
                b.sm = en.GetAttribute("sm");
                short i = 0;
                foreach (XmlNode ei in childNodes) {
                    Array.Resize(ref b.bbn, i + 1);
                    en = (XmlElement)ei;
                    b.bbn[i].bb = en.GetAttribute("bb");
                    b.bbn[i].name = en.GetAttribute("name");
                    b.bbn[i].url = en.GetAttribute("url");
                    b.bbn[i].size = (long)Math.Round(Conversion.Val(en.GetAttribute("size")));
                    i = (short)(i + 1);
                }
            }
            catch (Exception ex) {
                ProjectData.SetProjectError(ex);
                Exception ex2 = ex;
                this.tf = true;
                b.err = ex2.ToString();
                ProjectData.ClearProjectError();
            }
            return b;
        }

        private void UP_Load(object sender, EventArgs e) {
            this.upbak.WorkerReportsProgress = true;
            this.cbh = this.updcn(Application.StartupPath + @"\ver.xml");
            this.ubh = this.updcn(Application.StartupPath + @"\uphl116\ver.xml");
            if (this.tf) Interaction.MsgBox("更新时出现错误");
            this.TextBox1.Text = this.ubh.sm;
            if (!MySettingsProperty.Settings.df) {
                this.Button1.Text = "下载更新";
                this.Button1.Enabled = !this.tf;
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
            foreach (Process i in Process.GetProcesses()) {
                if (Operators.CompareString(i.ProcessName.ToLower(), "et", false) == 0) Interaction.MsgBox(i.ProcessName);
                if (Operators.CompareString(i.ProcessName.ToLower(), "excel", false) == 0) Interaction.MsgBox(i.ProcessName);
            }
        }

        private void Button3_Click_1(object sender, EventArgs e) {
            this.rnma();
        }

        private void Button4_Click(object sender, EventArgs e) {
            this.rnmb();
        }

        [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
        private void rnma() {
            try { MyProject.Computer.FileSystem.DeleteFile(System.Windows.Forms.Application.StartupPath + @"\verbak.xml", Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin, Microsoft.VisualBasic.FileIO.UICancelOption.DoNothing); }
            catch (Exception ex) { ProjectData.SetProjectError(ex); Exception ex2 = ex; ProjectData.ClearProjectError(); }
            try { Microsoft.VisualBasic.FileSystem.Rename(System.Windows.Forms.Application.StartupPath + @"\ver.xml", System.Windows.Forms.Application.StartupPath + @"\verbak.xml"); }
            catch (Exception ex) { ProjectData.SetProjectError(ex); Exception ex2 = ex; ProjectData.ClearProjectError(); }
        }

        [MethodImpl(MethodImplOptions.NoInlining | MethodImplOptions.NoOptimization)]
        private void rnmb() {
            try { MyProject.Computer.FileSystem.DeleteFile(System.Windows.Forms.Application.StartupPath + @"\ver.xml", Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin, Microsoft.VisualBasic.FileIO.UICancelOption.DoNothing); }
            catch (Exception ex) { ProjectData.SetProjectError(ex); Exception ex2 = ex; ProjectData.ClearProjectError(); }
            try { Microsoft.VisualBasic.FileSystem.Rename(System.Windows.Forms.Application.StartupPath + @"\verbak.xml", System.Windows.Forms.Application.StartupPath + @"\ver.xml"); }
            catch (Exception ex) { ProjectData.SetProjectError(ex); Exception ex2 = ex; ProjectData.ClearProjectError(); }
        }

        public struct bbh {
            public string err;
            public string bb;
            public string sm;
            public bbnz[] bbn;
        }

        public struct bbnz {
            public string name;
            public string bb;
            public string url;
            public long size;
        }

        public struct ufn {
            public string url;
            public string fnm;
        }
    }
}
