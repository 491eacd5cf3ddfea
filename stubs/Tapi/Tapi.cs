// Stand-in for the telephony library the samples import: the small types they use.
using System;

namespace Traysoft.AddTapi
{
    public enum TapiCallState { Idle, Dialing, Offering, Connected, Disconnected }

    public enum TapiMediaMode { Interactive, DigitalData }

    public delegate void TapiCallHandler(TapiCall call);

    public delegate void TapiErrorEventHandler(object sender, TapiErrorEventArgs e);

    public class TapiEventArgs : EventArgs
    {
        internal TapiEventArgs(TapiLine line, TapiCall call)
        {
            Line = line;
            Call = call;
        }

        public TapiLine Line { get; private set; }
        public TapiCall Call { get; private set; }
    }

    public class TapiErrorEventArgs : EventArgs
    {
        internal TapiErrorEventArgs(TapiLine line, string message)
        {
            Line = line;
            Message = message;
        }

        public TapiLine Line { get; private set; }
        public string Message { get; private set; }
    }

    public class TapiException : Exception
    {
        public TapiException(string message) : base(message) { }
    }

    public class TapiDisconnectException : TapiException
    {
        public TapiDisconnectException() : base("The call has been disconnected.") { }
    }
}
