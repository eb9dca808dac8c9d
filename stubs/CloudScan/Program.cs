// Stand-in for the cloud hash service that LanmeNo asks (http://cloud-scan.example/API_PATH_TOKEN/):
// on 127.0.0.1:<port> it serves <token>/<c>/api<cc>.php?h=<md5>&pwd=..., where c and cc begin the hash,
// and answers "1" when the hash is a line of the threat list file (lowercase MD5s), else "0".
// Usage: mono CloudScan.exe <port> <threat list file>
using System.IO;
using System.Linq;
using System.Net;
using System.Text.RegularExpressions;
using System.Threading;

namespace CloudScan
{
    public static class Program
    {
        public static void Main(string[] args)
        {
            Start(int.Parse(args[0]), args[1]);
            Thread.Sleep(Timeout.Infinite);
        }

        public static void Start(int port, string threatList)
        {
            var listener = new HttpListener();
            listener.Prefixes.Add("http://127.0.0.1:" + port + "/");
            listener.Start();
            new Thread(() =>
            {
                while (true)
                {
                    var context = listener.GetContext();
                    string hash = (context.Request.QueryString["h"] ?? "").ToLowerInvariant();
                    var path = Regex.Match(context.Request.Url.AbsolutePath, @"^/[^/]+/(.)/api(..)\.php$");
                    if (hash.Length < 2 || path.Groups[1].Value + path.Groups[2].Value != hash[0] + hash.Substring(0, 2))
                        context.Response.StatusCode = 404;
                    else
                        using (var answer = new StreamWriter(context.Response.OutputStream))
                            answer.Write(File.Exists(threatList) && File.ReadLines(threatList).Any(line => line.Trim() == hash) ? "1" : "0");
                    context.Response.Close();
                }
            }) { IsBackground = true }.Start();
        }
    }
}
