// Stand-in for the telephony library the samples import. A call is one TCP connection. On a voice
// call the caller sends text lines: a line that is a single key (0-9, *, #) is a key press, any
// other line is speech. Played sound goes to the caller as the WAV file's sample data.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace Traysoft.AddTapi
{
    public class TapiCall
    {
        static readonly Encoding Bytes = Encoding.GetEncoding("iso-8859-1");
        TcpClient client;
        readonly Queue<string> digits = new Queue<string>();
        readonly Queue<Sound> sounds = new Queue<Sound>();
        Thread player;
        BinaryWriter recording;

        internal TapiCall(TapiCallState state)
        {
            State = state;
        }

        public TapiCallState State { get; private set; }
        public string CallerID { get; private set; }

        // Reads the caller ID, then listens to the caller; false when the caller is gone first.
        internal bool Offer(TcpClient client)
        {
            this.client = client;
            StreamReader reader = new StreamReader(client.GetStream(), Bytes);
            try
            {
                CallerID = reader.ReadLine();
            }
            catch (IOException)
            {
            }
            if (CallerID == null)
            {
                Disconnect();
                return false;
            }
            new Thread(Listen) { IsBackground = true }.Start(reader);
            return true;
        }

        internal void Answer()
        {
            lock (this)
                if (State == TapiCallState.Offering)
                    State = TapiCallState.Connected;
        }

        internal void Connect(TcpClient client)
        {
            this.client = client;
            State = TapiCallState.Connected;
        }

        public void Disconnect()
        {
            lock (this)
            {
                StopRecording();
                sounds.Clear();
                State = TapiCallState.Disconnected;
                Monitor.PulseAll(this);
            }
            if (client != null)
                client.Close();
        }

        void Listen(object state)
        {
            StreamReader reader = (StreamReader)state;
            try
            {
                string text;
                while ((text = reader.ReadLine()) != null)
                    lock (this)
                    {
                        if ((text.Length == 1) && "0123456789*#".Contains(text))
                            digits.Enqueue(text);
                        else if (recording != null)
                            recording.Write(Bytes.GetBytes(text));
                        Monitor.PulseAll(this);
                    }
            }
            catch (Exception)
            {
            }
            Disconnect();
        }

        // Waits until done, or returns false once the seconds have passed; a hang-up throws.
        bool Wait(Func<bool> done, int seconds)
        {
            DateTime end = DateTime.Now.AddSeconds(seconds);
            lock (this)
                while (true)
                {
                    if (State == TapiCallState.Disconnected)
                        throw new TapiDisconnectException();
                    if (done())
                        return true;
                    TimeSpan left = end - DateTime.Now;
                    if (left <= TimeSpan.Zero)
                        return false;
                    Monitor.Wait(this, left);
                }
        }

        public string WaitForDigit(int seconds)
        {
            lock (this)
                return Wait(() => digits.Count > 0, seconds) ? digits.Dequeue() : "";
        }

        public void WaitUntilDone(int seconds)
        {
            Wait(() => sounds.Count == 0, seconds);
        }

        public void Play(string file, bool stop = false)
        {
            Sound sound = new Sound(file);
            lock (this)
            {
                if (State == TapiCallState.Disconnected)
                    throw new TapiDisconnectException();
                if (stop)
                    sounds.Clear();
                sounds.Enqueue(sound);
                Monitor.PulseAll(this);
                if (player == null)
                {
                    player = new Thread(PlayQueue) { IsBackground = true };
                    player.Start();
                }
            }
        }

        public void StopPlayback()
        {
            lock (this)
            {
                sounds.Clear();
                Monitor.PulseAll(this);
            }
        }

        // Sends the sound at the head of the queue a tenth of a second at a time; it leaves the
        // queue once sent, unless the queue was cleared meanwhile.
        void PlayQueue()
        {
            while (true)
            {
                Sound sound;
                lock (this)
                {
                    while ((sounds.Count == 0) && (State != TapiCallState.Disconnected))
                        Monitor.Wait(this);
                    if (State == TapiCallState.Disconnected)
                        return;
                    sound = sounds.Peek();
                }

                byte[] data = sound.Next();
                try
                {
                    client.GetStream().Write(data, 0, data.Length);
                }
                catch (Exception)
                {
                    Disconnect();
                    return;
                }
                Thread.Sleep(100);

                lock (this)
                {
                    if (sound.Done && (sounds.Count > 0) && (sounds.Peek() == sound))
                        sounds.Dequeue();
                    Monitor.PulseAll(this);
                }
            }
        }

        public void StartRecording(string file)
        {
            lock (this)
            {
                recording = new BinaryWriter(File.Create(file));
                WriteHeader(0);
            }
        }

        public void StopRecording()
        {
            lock (this)
            {
                if (recording == null)
                    return;
                WriteHeader((int)recording.BaseStream.Length - 44);
                recording.Close();
                recording = null;
            }
        }

        // PCM WAV, 8000 Hz, 8-bit, mono, with the given number of sample bytes.
        void WriteHeader(int samples)
        {
            recording.Seek(0, SeekOrigin.Begin);
            recording.Write(Encoding.ASCII.GetBytes("RIFF"));
            recording.Write(36 + samples);
            recording.Write(Encoding.ASCII.GetBytes("WAVEfmt "));
            recording.Write(16);
            recording.Write((short)1);
            recording.Write((short)1);
            recording.Write(8000);
            recording.Write(8000);
            recording.Write((short)1);
            recording.Write((short)8);
            recording.Write(Encoding.ASCII.GetBytes("data"));
            recording.Write(samples);
        }

        // The handle of a raw pseudo-terminal whose other side is pumped to and from the far end.
        public IntPtr GetCommHandle()
        {
            string slave;
            int master = Pty.Open(out slave);

            // Mono takes a handle that its own FileStream opened; the caller owns it from now on.
            FileStream opening = new FileStream(slave, FileMode.Open, FileAccess.ReadWrite);
            GC.SuppressFinalize(opening);
            IntPtr handle = opening.SafeFileHandle.DangerousGetHandle();
            opening.SafeFileHandle.SetHandleAsInvalid();

            NetworkStream stream = client.GetStream();
            Thread toTerminal = new Thread(() =>
            {
                byte[] buffer = new byte[4096];
                try
                {
                    for (int n; (n = stream.Read(buffer, 0, buffer.Length)) > 0; )
                        Pty.Write(master, buffer, n);
                }
                catch (Exception)
                {
                }
                Disconnect();
            }) { IsBackground = true };
            toTerminal.Start();

            // Closing the master once the call ends also ends a read pending on the caller's side.
            new Thread(() =>
            {
                byte[] buffer = new byte[4096];
                try
                {
                    for (int n; (State == TapiCallState.Connected) && ((n = Pty.Read(master, buffer)) >= 0); )
                        stream.Write(buffer, 0, n);
                }
                catch (Exception)
                {
                }
                Disconnect();
                toTerminal.Join();
                Pty.Close(master);
            }) { IsBackground = true }.Start();

            return handle;
        }

        class Sound
        {
            readonly BinaryReader data;
            readonly int tenth;
            int left;

            public Sound(string file)
            {
                data = new BinaryReader(new MemoryStream(File.ReadAllBytes(file)));
                data.ReadBytes(12);
                while (true)
                {
                    string id = Encoding.ASCII.GetString(data.ReadBytes(4));
                    int size = data.ReadInt32();
                    if (id == "data")
                    {
                        left = size;
                        return;
                    }
                    byte[] chunk = data.ReadBytes(size + size % 2);
                    if (id == "fmt ")
                        tenth = BitConverter.ToInt32(chunk, 8) / 10;
                }
            }

            public bool Done
            {
                get { return left == 0; }
            }

            public byte[] Next()
            {
                byte[] bytes = data.ReadBytes(Math.Min(tenth, left));
                left -= bytes.Length;
                return bytes;
            }
        }
    }
}
