// Stand-in for the web services the add-ins call, on this machine (127.0.0.1 and localhost), answering SOAP 1.1
// document/literal as their generated clients send and read it:
//   /prsv.asmx  session and licence: code gives a new code each call; ad, adn (sign in) and rtf
//               refuse; rda (the licence date) refuses with a SOAP fault.
//   /ym.asmx    ad ping: each call's cpu is written to the log and answered "ok".
//   /upd.asmx   update: up gives the version of <folder>/ver.xml; updcn lists it with each file's
//               name, version, size (K) and a URL under /files/ that serves the file's bytes.
//   /cde.asmx   HelloWorld answers; cda refuses with a SOAP fault.
//   WebServices.exe <port> <update folder> [log file]
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Security;
using System.Text;
using System.Xml;

namespace WebServices
{
    static class Program
    {
        const string Ns = "http://tempuri.org/";
        static string folder, log, baseUrl;
        static readonly Random random = new Random();

        static void Main(string[] args)
        {
            if (args.Length < 2)
            {
                Console.Error.WriteLine("usage: WebServices.exe <port> <update folder> [log file]");
                Environment.Exit(2);
            }
            baseUrl = "http://127.0.0.1:" + args[0] + "/";
            folder = Path.GetFullPath(args[1]);
            log = args.Length > 2 ? args[2] : "webservices.log";
            var listener = new HttpListener();
            listener.Prefixes.Add(baseUrl);
            listener.Prefixes.Add("http://localhost:" + args[0] + "/");
            listener.Start();
            Console.WriteLine("listening on " + baseUrl);
            while (true)
            {
                var context = listener.GetContext();
                try { Answer(context); }
                catch (Exception e) { Console.Error.WriteLine(e); }
                finally { context.Response.Close(); }
            }
        }

        static void Answer(HttpListenerContext context)
        {
            var path = context.Request.Url.AbsolutePath.ToLowerInvariant();
            if (path.StartsWith("/files/"))
            {
                var name = Uri.UnescapeDataString(context.Request.Url.AbsolutePath.Substring(7));
                var file = Path.GetFullPath(Path.Combine(folder, name));
                if (!file.StartsWith(folder + Path.DirectorySeparatorChar) || !File.Exists(file))
                {
                    context.Response.StatusCode = 404;
                    return;
                }
                var bytes = File.ReadAllBytes(file);
                context.Response.ContentLength64 = bytes.Length;
                context.Response.OutputStream.Write(bytes, 0, bytes.Length);
                return;
            }
            var request = new XmlDocument();
            request.Load(context.Request.InputStream);
            var call = request.GetElementsByTagName("Body", "http://schemas.xmlsoap.org/soap/envelope/")[0].FirstChild;
            string Arg(string name) => call[name, Ns]?.InnerText ?? "";
            string op = call.LocalName, result;
            Console.WriteLine(path + " " + op);
            switch (path + " " + op)
            {
                case "/prsv.asmx code": result = Text(random.Next(1000, 10000).ToString()); break;
                case "/prsv.asmx ad":
                case "/prsv.asmx adn": result = "<err>用户名或密码错误</err><nm /><vip>0001-01-01T00:00:00</vip>"; break;
                case "/prsv.asmx rtf": result = "false"; break;
                case "/ym.asmx ad":
                    File.AppendAllText(log, DateTime.Now.ToString("s") + " ad cpu=" + Arg("cpu") + Environment.NewLine);
                    result = "ok";
                    break;
                case "/upd.asmx up": result = Text(Version().GetAttribute("bb")); break;
                case "/upd.asmx updcn": result = Listing(); break;
                case "/cde.asmx HelloWorld": result = "Hello World"; break;
                case "/prsv.asmx rda":
                case "/cde.asmx cda": Fault(context, "拒绝：没有授权"); return;
                default: Fault(context, "No operation " + op + " at " + path); return;
            }
            Reply(context, 200, "<" + op + "Response xmlns=\"" + Ns + "\"><" + op + "Result>" + result + "</" + op + "Result></" + op + "Response>");
        }

        static string Text(string s) => SecurityElement.Escape(s);

        static XmlElement Version()
        {
            var doc = new XmlDocument();
            doc.Load(Path.Combine(folder, "ver.xml"));
            return doc.DocumentElement;
        }

        static string Listing()
        {
            var up = Version();
            var files = new StringBuilder();
            foreach (var cn in up.ChildNodes.OfType<XmlElement>())
            {
                var name = cn.GetAttribute("name");
                var file = Path.Combine(folder, name);
                long size = File.Exists(file) ? (new FileInfo(file).Length + 1023) / 1024 : 0;
                files.Append("<bbnz><name>" + Text(name) + "</name><bb>" + Text(cn.GetAttribute("bb")) + "</bb><url>"
                    + Text(baseUrl + "files/" + Uri.EscapeDataString(name)) + "</url><size>" + size + "</size></bbnz>");
            }
            return "<err /><bb>" + Text(up.GetAttribute("bb")) + "</bb><sm>" + Text(up.GetAttribute("sm")) + "</sm><bbn>" + files + "</bbn>";
        }

        static void Fault(HttpListenerContext context, string why) =>
            Reply(context, 500, "<soap:Fault><faultcode>soap:Server</faultcode><faultstring>" + Text(why) + "</faultstring><detail /></soap:Fault>");

        static void Reply(HttpListenerContext context, int status, string body)
        {
            var bytes = Encoding.UTF8.GetBytes("<?xml version=\"1.0\" encoding=\"utf-8\"?><soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\" "
                + "xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\"><soap:Body>" + body + "</soap:Body></soap:Envelope>");
            context.Response.StatusCode = status;
            context.Response.ContentType = "text/xml; charset=utf-8";
            context.Response.ContentLength64 = bytes.Length;
            context.Response.OutputStream.Write(bytes, 0, bytes.Length);
        }
    }
}
