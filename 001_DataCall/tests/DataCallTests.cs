/*
 * Runs the DataCall console program under script(1) so that it gets a terminal, plays the far end
 * of its calls with a loopback TcpListener, and checks what appears on its screen. The constructor
 * starts the program and a background thread that copies its output into a buffer; Expect reads
 * that buffer under the same lock, and Type sends keys. Each test dials the listener's port as the
 * number, so the connection the listener accepts is the call. Dispose stops the listener and kills
 * the program if it is still running.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using Xunit;

namespace DataCall.Tests
{
    // DataCall reads keys from a terminal, so it runs as its users start it, under script(1).
    public class DataCallTests : IDisposable
    {
        readonly Process program;
        readonly StringBuilder screen = new StringBuilder();
        /// <summary>
        /// Port 0 lets the system pick a free port; FarEndPort reads that port back after Start.
        /// </summary>
        readonly TcpListener farEnd = new TcpListener(IPAddress.Loopback, 0);

        public DataCallTests()
        {
            // -q keeps script quiet, -f flushes output as it comes, -e returns the child's exit
            // code and -c names the command; /dev/null as the typescript means no session is
            // recorded.
            ProcessStartInfo start = new ProcessStartInfo("script", "-qfec \"mono DataCall.exe\" /dev/null");
            start.UseShellExecute = false;
            start.RedirectStandardInput = true;
            start.RedirectStandardOutput = true;
            start.WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory;
            start.EnvironmentVariables["TERM"] = "xterm";
            program = Process.Start(start);
            new Thread(() =>
            {
                // Reading one character at a time lets a prompt that has no newline, such as the
                // dial prompt, reach the buffer at once.
                for (int c; (c = program.StandardOutput.Read()) >= 0; )
                    lock (screen)
                        screen.Append((char)c);
            }) { IsBackground = true }.Start();
            farEnd.Start();
        }

        public void Dispose()
        {
            farEnd.Stop();
            if (!program.HasExited)
                program.Kill();
        }

        int FarEndPort
        {
            get { return ((IPEndPoint)farEnd.LocalEndpoint).Port; }
        }

        // One key at a time, as a person types.
        void Type(string keys)
        {
            foreach (char key in keys)
            {
                program.StandardInput.Write(key);
                program.StandardInput.Flush();
                Thread.Sleep(200);
            }
        }

        void Expect(string text)
        {
            // Polls up to 100 times, 100 ms apart (about ten seconds), then asserts anyway, so a
            // timeout fails with the whole screen in the message.
            for (int i = 0; (i < 100) && !Screen.Contains(text); i++)
                Thread.Sleep(100);
            Assert.Contains(text, Screen);
        }

        string Screen
        {
            get
            {
                lock (screen)
                    return screen.ToString();
            }
        }

        [Fact]
        public void PicksTheLineDialsAndExchangesBytesUntilTheFarEndHangsUp()
        {
            Expect("3 - Data Line");
            Type("093");
            Expect("Please enter a number to dial: ");
            Type(FarEndPort + "\r");

            using (TcpClient call = farEnd.AcceptTcpClient())
            {
                // With a ten-second receive timeout, ReadLine and ReadBlock fail instead of
                // hanging when nothing arrives.
                call.ReceiveTimeout = 10000;
                StreamReader reader = new StreamReader(call.GetStream());
                // The first line the far end receives must be the calling line's number, 5003.
                Assert.Equal("5003", reader.ReadLine());
                Expect("Data connection has been established.");

                call.GetStream().Write(Encoding.ASCII.GetBytes("world"), 0, 5);
                Expect("world");
                Type("hello");
                char[] typed = new char[5];
                // ReadBlock waits until all five characters have come, though Type sends them 200
                // ms apart.
                reader.ReadBlock(typed, 0, typed.Length);
                Assert.Equal("hello", new string(typed));
            }

            // Leaving the using block closes the connection, which is the far end hanging up.
            Expect("Terminal session ended.");
            Expect("Press any key to exit.");
            Type("x");
            Assert.True(program.WaitForExit(10000));
        }

        [Fact]
        public void AFailedDialEndsInTheTapiError()
        {
            int port = FarEndPort;
            // Stopping the listener before dialing means the connection to that port is refused,
            // so the dial fails.
            farEnd.Stop();
            Expect("1 - Voice Line 1");
            Type("1");
            Expect("Please enter a number to dial: ");
            Type(port + "\r");

            Expect("Tapi error: ");
            Expect("Press any key to exit.");
        }
    }
}
