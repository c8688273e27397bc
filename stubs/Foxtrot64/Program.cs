// Stand-in for Foxtrot64.exe, the 64-bit helper process FenreBex starts on 64-bit Windows to look
// past the 32-bit redirection (a companion program). A plain stand-in: a hidden window titled
// "Foxtrot64" (what FenreBex finds), closed by WM_CLOSE; message 0x8300 opens the "Foxtrot64" pipe
// for one client, which sends a command and its argument as zero-terminated UTF-16 messages.
// FileExists answers "True"/"False" and an empty error text; GetExeInfoFromHwnd and StartMsgHook
// answer that the stand-in does not do them.
using System;
using System.IO;
using System.IO.Pipes;
using System.Text;
using System.Threading;
using System.Windows.Forms;

namespace Foxtrot64
{
    internal class HelperWindow : Form
    {
        private const int WM_CONNECT_PIPE = 0x8300;

        public HelperWindow()
        {
            Text = "Foxtrot64";
            ShowInTaskbar = false;
            WindowState = FormWindowState.Minimized;
            Opacity = 0;
        }

        protected override void WndProc(ref Message m)
        {
            if (m.Msg == WM_CONNECT_PIPE)
            {
                new Thread(ServeOneClient) { IsBackground = true }.Start();
            }
            base.WndProc(ref m);
        }

        private static void ServeOneClient()
        {
            try
            {
                using (var pipe = new NamedPipeServerStream("Foxtrot64", PipeDirection.InOut, 1))
                {
                    pipe.WaitForConnection();
                    string command = Read(pipe), argument = Read(pipe);
                    switch (command)
                    {
                        case "FileExists":
                            Write(pipe, File.Exists(argument) || Directory.Exists(argument) ? "True" : "False");
                            Write(pipe, "");
                            break;
                        case "StartMsgHook":
                            Write(pipe, "False");
                            Write(pipe, "0");
                            break;
                        default:
                            Write(pipe, "FALSE");
                            Write(pipe, "'" + command + "' is not done by the Foxtrot64 stand-in");
                            break;
                    }
                    pipe.WaitForPipeDrain();
                }
            }
            catch (IOException)
            {
            }
        }

        private static string Read(Stream pipe)
        {
            var bytes = new MemoryStream();
            var pair = new byte[2];
            while (pipe.Read(pair, 0, 2) == 2 && (pair[0] != 0 || pair[1] != 0))
            {
                bytes.Write(pair, 0, 2);
            }
            return Encoding.Unicode.GetString(bytes.ToArray());
        }

        private static void Write(Stream pipe, string text)
        {
            byte[] data = Encoding.Unicode.GetBytes(text + "\0");
            pipe.Write(data, 0, data.Length);
            pipe.Flush();
        }
    }

    internal static class Program
    {
        [STAThread]
        private static void Main()
        {
            Application.Run(new HelperWindow());
        }
    }
}
