using System;
using System.Diagnostics;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using System.Threading.Tasks;

namespace CSCommand
{
    /// <summary>
    /// Runs Command with Arguments as a process without a shell or a window. The last process
    /// started is the one that Suspend, Resume and Abort act on.
    /// </summary>
    public class CommandLine : IDisposable
    {
        private Process _process;
        private readonly object _raiseLock = new object();

        public string Command { get; set; } = "";
        public string Arguments { get; set; } = "";

        public delegate void OperationDoneEventHandler(object sender);
        public delegate void OperationProgressEventHandler(object sender, string res);

        /// <summary>
        /// Event that fires for each line of standard output or standard error.
        /// </summary>
        public event OperationProgressEventHandler OperationProgress;

        /// <summary>
        /// Event that fires once the process has ended and its last line was delivered.
        /// </summary>
        public event OperationDoneEventHandler OperationDone;

        [DllImport("libc")]
        private static extern int kill(int pid, int sig);
        [DllImport("ntdll.dll")]
        private static extern int NtSuspendProcess(IntPtr processHandle);
        [DllImport("ntdll.dll")]
        private static extern int NtResumeProcess(IntPtr processHandle);

        private const int SIGCONT = 18;
        private const int SIGSTOP = 19;

        private static bool IsUnix => Environment.OSVersion.Platform == PlatformID.Unix;

        private Process StartProcess()
        {
            _process = Process.Start(new ProcessStartInfo(Command, Arguments)
            {
                UseShellExecute = false,
                CreateNoWindow = true,
                // A redirected input keeps the child away from the caller's terminal.
                RedirectStandardInput = true,
                RedirectStandardOutput = true,
                RedirectStandardError = true,
                StandardOutputEncoding = Encoding.UTF8
            });
            return _process;
        }

        /// <summary>
        /// Runs the process and returns its standard output once it ends. No events are raised.
        /// </summary>
        public async Task<string> StartAsyncStandard()
        {
            Process process = StartProcess();
            Task<string> error = process.StandardError.ReadToEndAsync();
            string output = await process.StandardOutput.ReadToEndAsync();
            await error;
            return output;
        }

        /// <summary>
        /// Starts the process and returns at once. The events are raised through the
        /// SynchronizationContext of the caller, or directly when it has none.
        /// </summary>
        public void Start()
        {
            SynchronizationContext context = SynchronizationContext.Current;
            Process process = StartProcess();
            Task.WhenAll(
                Task.Run(() => ReadLines(process.StandardOutput, context)),
                Task.Run(() => ReadLines(process.StandardError, context)))
                .ContinueWith(t =>
                {
                    process.WaitForExit();
                    Raise(context, () => OperationDone?.Invoke(this));
                });
        }

        private void ReadLines(StreamReader reader, SynchronizationContext context)
        {
            string line;
            while ((line = reader.ReadLine()) != null)
                Raise(context, () => OperationProgress?.Invoke(this, line));
        }

        /// <summary>
        /// Delivers one event at a time, in the order the lines were read.
        /// </summary>
        private void Raise(SynchronizationContext context, Action action)
        {
            lock (_raiseLock)
            {
                if (context == null) action();
                else context.Send(_ => action(), null);
            }
        }

        public void Suspend()
        {
            if (IsUnix) kill(_process.Id, SIGSTOP);
            else NtSuspendProcess(_process.Handle);
        }

        public void Resume()
        {
            if (IsUnix) kill(_process.Id, SIGCONT);
            else NtResumeProcess(_process.Handle);
        }

        public void Abort()
        {
            _process.Kill();
        }

        public void Dispose()
        {
            _process?.Dispose();
        }
    }
}
