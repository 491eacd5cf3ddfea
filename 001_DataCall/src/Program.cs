/*
 * Lets the user pick a telephony line, dials a number as a digital data call, and runs a console
 * terminal over the connection. Main polls the call state once a second until the call is idle or
 * disconnected. Meanwhile DataCallHandler, registered as the line's call handler in Open, wraps
 * the call's comm handle in an asynchronous FileStream. TerminalSession writes typed keys to that
 * stream, while a chain of one-byte asynchronous reads prints incoming bytes, each callback
 * starting the next read. The finally block calls Shutdown on every exit path.
 */
using System;
using System.IO;
using System.Threading;
using Microsoft.Win32.SafeHandles;
using Traysoft.AddTapi;

namespace DataCall
{
    class Program
    {
        static void Main(string[] args)
        {
            try
            {
                TapiApp.Initialize("DataCall");

                TapiApp.TapiError += new TapiErrorEventHandler(OnTapiError);

                // Names are copied in index order so the zero-based index from Select maps
                // straight back to TapiApp.Lines.
                string[] availableLines = new string[TapiApp.Lines.Count];

                for (int i = 0; i < availableLines.Length; i++)
                    availableLines[i] = TapiApp.Lines[i].Name;

                int selection = Select("Please select line:", availableLines);

                TapiLine line = TapiApp.Lines[selection];

                Console.Write("Please enter a number to dial: ");
                string numberToDial = Console.ReadLine().Trim();

                line.Open(false, new TapiCallHandler(DataCallHandler), TapiMediaMode.DigitalData);

                Console.WriteLine("Dialing {0}", numberToDial);
                TapiCall call = line.Dial(numberToDial, false, TapiMediaMode.DigitalData);

                // The loop ends only when the call is Idle or Disconnected, so the handler's
                // Disconnect is what normally releases Main.
                do
                {
                    Thread.Sleep(1000);
                }
                while ((call.State != TapiCallState.Idle) && (call.State != TapiCallState.Disconnected));

                line.Close();

                Console.WriteLine("\nPress any key to exit.");
                Console.ReadKey(true);
            }
            catch (TapiException ex)
            {
                Console.WriteLine("\n\nTapiException!\n{0}\n", ex.Message);
                Console.ReadKey(false);
            }
            catch (Exception ex)
            {
                Console.WriteLine("\n\nException!\n{0}\n", ex.Message);
                Console.ReadKey(false);
            }
            finally
            {
                TapiApp.Shutdown();
            }
        }


        static void DataCallHandler(TapiCall tapiCall)
        {
            SafeFileHandle commHandle = null;

            try
            {
                Console.WriteLine("Data connection has been established.");
                Console.WriteLine("Starting terminal session. Press <Esc> to disconnected the call.\n");


                // Passing true makes the SafeFileHandle own the comm handle, so closing it also
                // closes the handle.
                commHandle = new SafeFileHandle(tapiCall.GetCommHandle(), true);

                // The final true opens the stream for asynchronous I/O, which the BeginRead in
                // BeginAsyncRead relies on.
                using (FileStream fs = new FileStream(commHandle, FileAccess.ReadWrite, 4096, true))
                {
                    TerminalSession(fs, tapiCall);
                }

                Console.WriteLine("\n\nTerminal session ended.");
            }
            catch (Exception e)
            {
                Console.WriteLine("\n\nException in DataCallHandler: {0}\n", e.Message);
            }
            finally
            {
                if (commHandle != null)
                    commHandle.Close();

                // Disconnect runs even after an exception, so the call leaves Connected and Main's
                // polling loop can finish.
                tapiCall.Disconnect();
            }
        }


        static void TerminalSession(FileStream fs, TapiCall tapiCall)
        {
            BeginAsyncRead(fs);

            // The loop stops when Escape is pressed or the call leaves Connected, and the 10 ms
            // sleep keeps key polling from spinning.
            while (tapiCall.State == TapiCallState.Connected)
            {
                if (Console.KeyAvailable)
                {
                    ConsoleKeyInfo ki = Console.ReadKey();

                    if (ki.Key == ConsoleKey.Escape)
                        break;

                    // Only characters 1 to 255 fit in one byte. For example 'A' (65) is sent as a
                    // single byte, while NUL and wider characters are dropped. Flush pushes each
                    // key out at once.
                    if ((ki.KeyChar > 0) && (ki.KeyChar < 256))
                    {
                        fs.WriteByte((byte)ki.KeyChar);
                        fs.Flush();
                    }
                }

                Thread.Sleep(10);
            }
        }


        static void BeginAsyncRead(FileStream fs)
        {
            try
            {
                AsyncReadState readState = new AsyncReadState();
                readState.Data = new byte[1];
                readState.Stream = fs;

                // Reading a single byte lets each received character be echoed as soon as it
                // arrives.
                fs.BeginRead(readState.Data, 0, 1, new AsyncCallback(AsyncReadCallback), readState);
            }
            catch (OperationCanceledException)
            {
            }
        }


        static void AsyncReadCallback(IAsyncResult ar)
        {
            try
            {
                AsyncReadState readState = (AsyncReadState)ar.AsyncState;
                // EndRead returns 0 or 1 here, and the next read is started either way.
                int count = readState.Stream.EndRead(ar);

                for (int i = 0; i < count; i++)
                {
                    Console.Write((char)readState.Data[i]);
                }

                // Starting the next read only from the callback keeps one read pending at a time.
                // The chain stops when EndRead or BeginRead throws.
                BeginAsyncRead(readState.Stream);
            }
            catch (Exception e)
            {
                Console.WriteLine("\n\nException in AsyncReadCallback: {0}", e.Message);
            }
        }


        /// <summary>
        /// Carries the buffer and stream from BeginRead to its callback through AsyncState.
        /// </summary>
        class AsyncReadState
        {
            public byte[] Data;
            public FileStream Stream;
        }


        static void OnTapiError(object sender, TapiErrorEventArgs e)
        {
            Console.WriteLine("\n\nTapi error: {0}\n", e.Message);
        }

        /// <summary>
        /// Reads digit keys without echo until one falls in 1..Length, then returns it minus one.
        /// For example, pressing 2 with three lines returns 1. Only 1 to 9 can be chosen, and with
        /// an empty list no key is accepted.
        /// </summary>
        static int Select(string prompt, string[] selection)
        {
            Console.WriteLine(prompt);

            for (int i = 0; i < selection.Length; i++)
                Console.WriteLine("{0} - {1}", i + 1, selection[i]);

            int choice = 0;

            do
            {
                char c = Console.ReadKey(true).KeyChar;

                if (Char.IsDigit(c))
                {
                    choice = Int32.Parse(String.Format("{0}", c));

                    if ((choice < 1) || (choice > selection.Length))
                        choice = 0;
                }

            } while (choice == 0);

            return choice - 1;
        }
    }
}
