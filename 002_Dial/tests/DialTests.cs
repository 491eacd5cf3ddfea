/*
 * Starts the web page under fastcgi-mono-server4 behind nginx, once for the whole test class, then
 * drives it over HTTP as a browser would. The constructor repeats the first GET every half second
 * until the page answers and keeps that page. Dial posts the page's hidden fields back with a
 * chosen line and number and returns the error label's text. The dial test listens on a free
 * loopback port and dials it. It then removes a line from the installed lines.txt to see how the
 * page responds, and it restores the file afterwards.
 */
using System;
using System.Collections.Specialized;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using Xunit;

namespace Dial.Tests
{
    // The page in its host as the README starts it: fastcgi-mono-server4 behind nginx.
    public class Host : IDisposable
    {
        /// <summary>
        /// Four folders above the test binaries; this folder must hold src/ and nginx.conf.
        /// </summary>
        public static readonly string Folder = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../.."));
        public const string Page = "http://127.0.0.1:8080/";
        /// <summary>
        /// FastCGI is served on port 9000; nginx, as set up by the folder's nginx.conf, must serve
        /// Page on port 8080 and pass requests on to it.
        /// </summary>
        readonly Process server = Process.Start("fastcgi-mono-server4", "/applications=/:" + Folder + "/src/ /socket=tcp:127.0.0.1:9000");
        readonly Process nginx = Process.Start("nginx", "-p " + Folder + " -c nginx.conf");

        public void Dispose()
        {
            nginx.Kill();
            server.Kill();
        }
    }

    public class DialTests : IClassFixture<Host>
    {
        readonly WebClient browser = new WebClient();
        readonly string firstLoad;

        public DialTests(Host host)
        {
            // i counts failures: the first 60 each wait 500 ms, and the failure at i == 60 is
            // rethrown, so the page has about 30 seconds to come up.
            for (int i = 0; firstLoad == null; i++)
                try
                {
                    firstLoad = browser.DownloadString(Host.Page);
                }
                catch (WebException)
                {
                    if (i == 60)
                        throw;
                    Thread.Sleep(500);
                }
        }

        // Posts the form back as the Dial button does; returns the label's text.
        string Dial(string line, string number)
        {
            NameValueCollection form = new NameValueCollection();
            // Copying every hidden input of the first load lets the server treat the post as a
            // postback of that page.
            foreach (Match hidden in Regex.Matches(firstLoad, "<input type=\"hidden\" name=\"(\\w+)\" id=\"\\w+\" value=\"([^\"]*)\""))
                form[hidden.Groups[1].Value] = hidden.Groups[2].Value;
            form["DropDownListLine"] = line;
            form["TextBoxNumber"] = number;
            // Sending the button's name and value marks the post as a click on Dial.
            form["ButtonDial"] = "Dial";
            string page = Encoding.UTF8.GetString(browser.UploadValues(Host.Page, form));
            // A page without the label gives an empty string here, which reads the same as no
            // error.
            return Regex.Match(page, "<span id=\"LabelError\">(.*)</span>").Groups[1].Value;
        }

        [Fact]
        public void FirstLoadListsTheLines()
        {
            Assert.Contains("<option value=\"Voice Line 1\">Voice Line 1</option>", firstLoad);
            Assert.Contains("<option value=\"Voice Line 2\">Voice Line 2</option>", firstLoad);
            Assert.Contains("<option value=\"Data Line\">Data Line</option>", firstLoad);
        }

        [Fact]
        public void DialCallsTheNumberFromTheChosenLineOrSaysWhatIsMissing()
        {
            TcpListener farEnd = new TcpListener(IPAddress.Loopback, 0);
            farEnd.Start();
            string number = ((IPEndPoint)farEnd.LocalEndpoint).Port.ToString();

            Assert.Equal("", Dial("Voice Line 2", number));
            using (TcpClient call = farEnd.AcceptTcpClient())
                Assert.Equal("5002", new StreamReader(call.GetStream()).ReadLine());

            // A number made of one space must count as no number.
            Assert.Equal("Please enter number to dial", Dial("Voice Line 2", " "));

            string lines = Path.Combine(Host.Folder, "src/bin/lines.txt");
            string installed = File.ReadAllText(lines);
            try
            {
                File.WriteAllText(lines, installed.Replace("5002 voice Voice Line 2", ""));
                Thread.Sleep(1500);
                Assert.Equal("Please select line for outgoing call", Dial("Voice Line 2", number));
            }
            finally
            {
                // Done in finally, so the file is restored even when an assertion fails.
                File.WriteAllText(lines, installed);
                farEnd.Stop();
            }
        }
    }
}
