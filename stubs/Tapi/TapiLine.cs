// Stand-in for the telephony library the samples import. A line's number is a TCP port on
// localhost: an open line that answers calls listens there, and Dial connects to the number's port.
using System;
using System.Collections.Generic;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace Traysoft.AddTapi
{
    public class TapiLine
    {
        TapiCallHandler handler;
        TcpListener listener;
        readonly List<TapiCall> calls = new List<TapiCall>();

        internal TapiLine(string number, bool supportsVoice, string name)
        {
            Number = number;
            SupportsVoice = supportsVoice;
            Name = name;
        }

        internal string Number { get; private set; }
        public string Name { get; private set; }
        public bool SupportsVoice { get; private set; }
        public bool IsOpen { get; private set; }
        public int RingsToAnswer { get; set; }

        /// <summary>
        /// mode is ignored here, so any connection accepted on the port is offered as a call; the
        /// library opens the line for the given media mode.
        /// </summary>
        public void Open(bool answer, TapiCallHandler handler, TapiMediaMode mode = TapiMediaMode.Interactive)
        {
            if (answer)
            {
                try
                {
                    listener = new TcpListener(IPAddress.Loopback, int.Parse(Number));
                    listener.Start();
                }
                catch (SocketException e)
                {
                    listener = null;
                    throw new TapiException(String.Format("Line '{0}' cannot listen on port {1}: {2}", Name, Number, e.Message));
                }
                new Thread(Listen) { IsBackground = true }.Start(listener);
            }
            this.handler = handler;
            IsOpen = true;
        }

        public void Close()
        {
            if (listener != null)
                listener.Stop();
            listener = null;
            lock (calls)
            {
                foreach (TapiCall call in calls)
                    call.Disconnect();
                calls.Clear();
            }
            IsOpen = false;
        }

        /// <summary>
        /// mode is ignored here, so the far end sees the same connection whatever mode is given;
        /// the library places the call with that media mode.
        /// </summary>
        public TapiCall Dial(string number, bool wait, TapiMediaMode mode)
        {
            if (!IsOpen)
                throw new TapiException(String.Format("Line '{0}' is not open.", Name));

            TapiCall call = Add(new TapiCall(TapiCallState.Dialing));
            new Thread(() =>
            {
                try
                {
                    TcpClient client = new TcpClient("localhost", int.Parse(number));
                    byte[] callerId = Encoding.ASCII.GetBytes(Number + "\n");
                    client.GetStream().Write(callerId, 0, callerId.Length);
                    call.Connect(client);
                }
                catch (Exception e)
                {
                    call.Disconnect();
                    TapiApp.RaiseError(this, String.Format("Dialing {0} failed: {1}", number, e.Message));
                    return;
                }
                Run(call);
            }) { IsBackground = true }.Start();
            return call;
        }

        void Listen(object state)
        {
            TcpListener listening = (TcpListener)state;
            while (true)
            {
                TcpClient client;
                try
                {
                    client = listening.AcceptTcpClient();
                }
                catch (Exception)
                {
                    return;
                }
                new Thread(Answer) { IsBackground = true }.Start(client);
            }
        }

        // The caller's first text line is its caller ID; the line rings once a second and answers
        // after RingsToAnswer rings (0: never by itself).
        void Answer(object state)
        {
            TapiCall call = Add(new TapiCall(TapiCallState.Offering));
            if (!call.Offer((TcpClient)state))
            {
                TapiApp.RaiseError(this, "The caller hung up before sending its caller ID.");
                return;
            }
            TapiApp.RaiseIncomingCall(this, call);

            int rings = 0;
            while (call.State == TapiCallState.Offering)
            {
                Thread.Sleep(1000);
                if ((RingsToAnswer > 0) && (++rings >= RingsToAnswer))
                    call.Answer();
            }
            Run(call);
        }

        TapiCall Add(TapiCall call)
        {
            lock (calls)
                calls.Add(call);
            return call;
        }

        void Run(TapiCall call)
        {
            if ((call.State == TapiCallState.Connected) && (handler != null))
                handler(call);
        }
    }
}
