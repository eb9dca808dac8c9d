/*
 * Runs as a hidden tray application that asks a cloud service about executables and quarantines
 * flagged ones. A file watcher queues new files under the configured root, and a short timer
 * drains the queue in batches. A WMI event watcher separately checks the image of each newly
 * started process. Both paths MD5-hash the file, query a URL built from the CloudUrl setting and
 * the hash, and on the reply "1" rename the file to a .virus extension and show a balloon; the
 * process path kills the process tree first. The queue list is shared between watcher and timer
 * threads and is only touched under its own lock.
 */
using System;
using System.Net;
using System.IO;
using System.Collections.Generic;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using System.Timers;
using System.Diagnostics;
using System.Management;
using System.Security.Cryptography;
using System.Net.NetworkInformation;

namespace LanmeNo
{
    public partial class Form1 : Form
    {
        /// <summary>
        /// Pending paths from file-created events; callers take a lock on the list itself before
        /// reading or changing it.
        /// </summary>
        public List<string> filesToProcess = new List<string>();
        /// <summary>
        /// Debounce timer, restarted on every queued path and stopped again in its own handler.
        /// </summary>
        public System.Timers.Timer aTimer;

        /// <summary>
        /// Held in a static field so the named mutex stays referenced for the whole run.
        /// </summary>
        static Mutex mutex;

        public Form1()
        {
            InitializeComponent();
            contextMenu = new System.Windows.Forms.ContextMenu();
            contextMenu.MenuItems.Add("Exit", ExitApplication);
            this.notifyIcon1.ContextMenu = contextMenu;

            // WatchRoot must name an existing directory, or the watcher constructor throws and the
            // form never starts.
            string root = System.Configuration.ConfigurationManager.AppSettings["WatchRoot"];
            FileSystemWatcher w = new FileSystemWatcher(root);
            w.IncludeSubdirectories = true;
            w.Created += OnFileCreated;

            aTimer = new System.Timers.Timer(10);
            aTimer.Elapsed += OnTimerElapsed;

            // Events are enabled only after the timer exists, so OnFileCreated never sees a null
            // timer.
            w.EnableRaisingEvents = true;

            NetworkChange.NetworkAvailabilityChanged += new NetworkAvailabilityChangedEventHandler(NetworkAvailabilityChanged);

            WatchForProcessStart();
        }

        #region "Instance"
        [STAThread]
        static void Main()
        {
            bool isCreated;
            // If another process already created the mutex, isCreated comes back false and this
            // launch exits before any form or watcher is created.
            mutex = new Mutex(true, "AlvivikRTP", out isCreated);
            if (!isCreated)
            {
                return;
            }
            Application.EnableVisualStyles();
            Application.SetCompatibleTextRenderingDefault(false);
            Application.Run(new Form1());
        }
        #endregion

        #region "Timers and Other Bs"
        public void OnTimerElapsed(object sender, ElapsedEventArgs e)
        {
            // Stopping here makes each restart fire once, even though the timer auto-resets by
            // default.
            aTimer.Stop();
            ProcessFiles();

        }

        public void ProcessFiles()
        {
            List<string> files;
            lock (filesToProcess)
            {
                // Copying and clearing inside the lock lets the slow network checks run unlocked,
                // while new events fill the now-empty list.
                files = new List<string>(filesToProcess);
                filesToProcess.Clear();
            }
            foreach (string file in files)
            {
                CheckFile(file);
            }
        }
        #endregion

        #region "Network Connection"
        public void NetworkAvailabilityChanged(object sender, NetworkAvailabilityEventArgs e)
        {
            if (e.IsAvailable)
            {
                this.notifyIcon1.Text = "Alvivik Real Time Protection [Connected To Cloud]";
            }
            else
            {
                this.notifyIcon1.Text = "Alvivik Real Time Protection [Not Connected]";
            }
        }
        #endregion

        #region  "Check File Using MD5 Hash"
        public void CV2(string fpp, int prID)
        {

        }
        public void CheckFile(string path)
        {
            try
            {
                // Lower-cased substring tests: "C:\Tools\App.EXE" qualifies, anything under
                // "...\System32\..." is skipped.
                if (!path.ToLower().Contains("system32") && path.ToLower().Contains(".exe"))
                {
                    string hash = GetMD5HashFromFile(path);
                    System.Net.WebClient wc = new System.Net.WebClient();
                    // For a hash starting "ab", the URL is CloudUrl + "a" + "/api" + "ab" +
                    // ".php?h=" + the full hash plus the password parameter.
                    var answer = wc.DownloadString(System.Configuration.ConfigurationManager.AppSettings["CloudUrl"] + hash.Substring(0, 1) + "/api" + hash.Substring(0, 2) + ".php?h=" + hash + "&pwd=YOUR_API_PASSWORD");
                    if (answer == "1")
                    {
                        // ChangeExtension turns "C:\d\app.exe" into "C:\d\app.virus".
                        System.IO.File.Move(path, Path.ChangeExtension(path, ".virus"));
                        notifyIcon1.BalloonTipIcon = ToolTipIcon.Info;
                        notifyIcon1.BalloonTipTitle = "Alvivik Real Time Protection";
                        notifyIcon1.BalloonTipText = "Threat Detected >> " + path;
                        notifyIcon1.ShowBalloonTip(1000);
                    }
                }
            }
            catch (IOException ex) when ((ex.HResult & 0xFFFF) == 32)
            {
                // Locked by its writer: scan it on the next tick.
                lock (filesToProcess) filesToProcess.Add(path);
                // A file its writer keeps open is re-queued every 10 ms until it can be read;
                // other failures reach the bare catch and the path is dropped.
                aTimer.Start();
            }
            catch { }
        }
        #endregion

        #region "When File Created"

        public void OnFileCreated(object sender, FileSystemEventArgs e)
        {
            lock (filesToProcess)
            {
                filesToProcess.Add(e.FullPath);
            }
            // Restarting on each event batches a burst of creations until 10 ms pass with no new
            // file.
            aTimer.Stop();
            aTimer.Start();
        }

        #endregion

        #region "Exit"
        public System.Windows.Forms.ContextMenu contextMenu;  
        public void ExitApplication(System.Object sender, System.EventArgs e)
        {

            // Disposing the icon first takes it out of the tray immediately, before the message
            // loop ends.
            notifyIcon1.Dispose();
            Application.Exit();
        }
        #endregion

        #region "WMI Process Watcher"
        public void WatchForProcessStart()
        {
            // WITHIN polls every 0.025 seconds, and LIKE '%' matches every process name.
            String query = "SELECT TargetInstance " +
                           " FROM __InstanceCreationEvent " +
                           "WITHIN  .025 " +
                           " WHERE TargetInstance ISA 'Win32_Process' " +
                           "   AND TargetInstance.Name like '%'";
            String scope = @"\\.\root\CIMV2";

            ManagementEventWatcher watcher = new ManagementEventWatcher(scope, query);
            watcher.EventArrived += new EventArrivedEventHandler(ProcessStarted);
            watcher.Start();
        }
        public void ProcessStarted(object sender, EventArrivedEventArgs e)
        {
            try
            {
                ManagementBaseObject instance = (ManagementBaseObject)e.NewEvent.Properties["TargetInstance"].Value;
                // Processes whose path WMI does not report throw here and end silently in the
                // catch.
                string path = instance.Properties["ExecutablePath"].Value.ToString();
                string processId = instance.Properties["ProcessID"].Value.ToString();
                if (!path.ToLower().Contains("system32"))
                {
                    string hash = GetMD5HashFromFile(path);
                    System.Net.WebClient wc = new System.Net.WebClient();
                    var answer = wc.DownloadString(System.Configuration.ConfigurationManager.AppSettings["CloudUrl"] + hash.Substring(0, 1) + "/api" + hash.Substring(0, 2) + ".php?h=" + hash + "&pwd=YOUR_API_PASSWORD");
                    if (answer == "1")
                    {
                        // Unlike CheckFile, no ".exe" filter applies here, and the process tree is
                        // killed before the rename.
                        KillProcessAndChildren(Int32.Parse(processId));
                        System.IO.File.Move(path, Path.ChangeExtension(path, ".virus"));
                        notifyIcon1.BalloonTipIcon = ToolTipIcon.Info;
                        notifyIcon1.BalloonTipTitle = "Alvivik Real Time Protection";
                        notifyIcon1.BalloonTipText = "Threat Detected >> " + path;
                        notifyIcon1.ShowBalloonTip(3000);
                    }
                }
            }
            catch { }
        }
        #endregion

        #region "Hash Generator"
        public string GetMD5HashFromFile(string filePath)
        {
            using (var md5 = MD5.Create())
            {
                using (var stream = File.OpenRead(filePath))
                {
                    var hash = md5.ComputeHash(stream);
                    // Two bytes 0xAB, 0x01 give "AB-01", then "ab01"; a full digest yields 32
                    // lowercase hex characters, as the URL slicing expects.
                    return BitConverter.ToString(hash).Replace("-", "").ToLower();
                }
            }
        }
        #endregion

        #region "Killer"
        public static void KillProcessAndChildren(int pid)
        {
            // Stops the recursion at PID 0, the idle process.
            if (pid == 0)
            {
                return;
            }
            ManagementObjectSearcher searcher = new ManagementObjectSearcher("Select * From Win32_Process Where ParentProcessID=" + pid);
            ManagementObjectCollection moc = searcher.Get();
            foreach (ManagementObject mo in moc)
            {
                // Depth-first, so children die before their parent.
                KillProcessAndChildren(Convert.ToInt32(mo["ProcessID"]));
            }
            try
            {
                Process proc = Process.GetProcessById(pid);
                proc.Kill();
            }
            catch (ArgumentException)
            {
            }
        }
        #endregion

    }
}
