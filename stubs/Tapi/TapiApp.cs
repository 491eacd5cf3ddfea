// Stand-in for the telephony library the samples import. The machine's telephone devices are the
// entries of lines.txt beside this assembly; the file is watched while the library is initialised.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;

namespace Traysoft.AddTapi
{
    public static class TapiApp
    {
        static SynchronizationContext context;
        static Timer watch;
        static List<TapiLine> watched;

        static TapiApp()
        {
            UseSynchronizationContext = true;
            Lines = new List<TapiLine>();
        }

        public static bool UseSynchronizationContext { get; set; }
        public static List<TapiLine> Lines { get; private set; }

        public static event TapiErrorEventHandler TapiError;
        public static event EventHandler<TapiEventArgs> LineAdded;
        public static event EventHandler<TapiEventArgs> LineClosed;
        public static event EventHandler<TapiEventArgs> LineRemoved;
        public static event EventHandler<TapiEventArgs> IncomingCall;

        /// <summary>
        /// appName is ignored in this stub, whereas the library passes it to the telephony service
        /// when it initialises.
        /// </summary>
        public static void Initialize(string appName)
        {
            context = UseSynchronizationContext ? SynchronizationContext.Current : null;
            watched = ReadLines();
            Lines = new List<TapiLine>(watched);
            watch = new Timer(Watch, null, 500, 500);
        }

        public static void Shutdown()
        {
            if (watch != null)
                watch.Dispose();
            watch = null;
            foreach (TapiLine line in Lines.Where(l => l.IsOpen).ToList())
                line.Close();
        }

        // The file beside this assembly; under ASP.NET the assembly is shadow-copied, so its
        // CodeBase, not its Location, names the folder.
        static string LinesFile
        {
            get
            {
                string assembly = new Uri(typeof(TapiApp).Assembly.CodeBase).LocalPath;
                return Path.Combine(Path.GetDirectoryName(assembly), "lines.txt");
            }
        }

        // One entry a line: <number> <voice|data> <name>; '#' starts a comment.
        static List<TapiLine> ReadLines()
        {
            List<TapiLine> lines = new List<TapiLine>();
            foreach (string text in File.ReadAllLines(LinesFile))
            {
                string[] parts = text.Split('#')[0].Trim().Split(new[] { ' ', '\t' }, 3, StringSplitOptions.RemoveEmptyEntries);
                if (parts.Length == 3)
                    lines.Add(new TapiLine(parts[0], parts[1] == "voice", parts[2].Trim()));
            }
            return lines;
        }

        static void Watch(object state)
        {
            lock (watched)
            {
                List<TapiLine> now;
                try
                {
                    now = ReadLines();
                }
                catch (IOException)
                {
                    return;
                }

                foreach (TapiLine line in watched.Where(l => !now.Any(n => n.Number == l.Number)).ToList())
                {
                    watched.Remove(line);
                    Raise(() =>
                    {
                        if (line.IsOpen)
                        {
                            line.Close();
                            Raise(LineClosed, line, null);
                        }
                        Lines.Remove(line);
                        Raise(LineRemoved, line, null);
                    });
                }

                foreach (TapiLine line in now.Where(n => !watched.Any(l => l.Number == n.Number)))
                {
                    watched.Add(line);
                    Raise(() =>
                    {
                        Lines.Add(line);
                        Raise(LineAdded, line, null);
                    });
                }
            }
        }

        // Events go through the context current at Initialize, or else run on the calling thread.
        static void Raise(Action action)
        {
            if (context != null)
                context.Post(state => action(), null);
            else
                action();
        }

        static void Raise(EventHandler<TapiEventArgs> handler, TapiLine line, TapiCall call)
        {
            if (handler != null)
                handler(null, new TapiEventArgs(line, call));
        }

        internal static void RaiseIncomingCall(TapiLine line, TapiCall call)
        {
            Raise(() => Raise(IncomingCall, line, call));
        }

        internal static void RaiseError(TapiLine line, string message)
        {
            Raise(() =>
            {
                if (TapiError != null)
                    TapiError(null, new TapiErrorEventArgs(line, message));
            });
        }
    }
}
