// Stands in for NewCMU, the NewPOS POS's report server (a program of the POS) on the named pipe 014 NewPOS asks:
// mono NewCMU.exe <pipeName> <reportDir> <request.log>
// Each request is the 444-byte MxServerRequest 014 sends and goes back with its reply fields set. A CMU request
// (type 1) copies the report the run supplies, <reportDir>/<ReportID>_<RegisterID>.* (e.g. 47_1.xml.rar), to the
// export file the request names and answers OK_REQUESTEDDATASENT, or ERROR_REQUESTEDDATANOTFOUND when the run
// supplied none. An INI request (type 2) is answered with an empty value and NOT_SET. Every request is logged.
using System;
using System.IO;
using System.IO.Pipes;
using System.Linq;
using System.Text;

namespace NewCMU
{
    static class Program
    {
        const int RequestSize = 444;
        const int RequestedDataSent = 0x8FF9F2, RequestedDataNotFound = 0x3FF0F2;

        static string Text(byte[] b, int offset, int size)
        {
            var s = Encoding.ASCII.GetString(b, offset, size);
            int end = s.IndexOf('\0');
            return end < 0 ? s : s.Substring(0, end);
        }

        static void Log(string log, string line)
        {
            File.AppendAllText(log, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss ") + line + Environment.NewLine);
        }

        static void Answer(byte[] b, string reportDir, string log)
        {
            BitConverter.GetBytes(1).CopyTo(b, 4); // MXRESPONSE_SUCCESS
            if (BitConverter.ToInt32(b, 0) == 1)
            {
                int report = BitConverter.ToInt32(b, 8), register = BitConverter.ToInt32(b, 12);
                string target = Text(b, 32, 100);
                string source = Directory.GetFiles(reportDir, report + "_" + register + ".*").FirstOrDefault();
                if (source != null)
                    File.Copy(source, target, true);
                BitConverter.GetBytes(source != null ? RequestedDataSent : RequestedDataNotFound).CopyTo(b, 136);
                Log(log, string.Format("CMU report {0} register {1} date {2} op {3} table {4} -> {5} {6}", report, register,
                    Text(b, 22, 10), Text(b, 20, 2), BitConverter.ToInt32(b, 132), target, source != null ? "sent" : "not found"));
            }
            else
            {
                BitConverter.GetBytes(0).CopyTo(b, 440); // NOT_SET
                Log(log, string.Format("INI {0}/{1} -> not set", Text(b, 140, 100), Text(b, 240, 100)));
            }
        }

        static void Main(string[] args)
        {
            string pipeName = args[0], reportDir = args[1], log = args[2];
            Log(log, "NewCMU stand-in on pipe " + pipeName);
            // The next listener is made before the current one is served, so the client never finds the pipe gone.
            var next = new NamedPipeServerStream(pipeName, PipeDirection.InOut, NamedPipeServerStream.MaxAllowedServerInstances);
            while (true)
            {
                var current = next;
                current.WaitForConnection();
                next = new NamedPipeServerStream(pipeName, PipeDirection.InOut, NamedPipeServerStream.MaxAllowedServerInstances);
                using (var pipe = current)
                {
                    try
                    {
                        var b = new byte[RequestSize];
                        int total = 0, read;
                        while (total < b.Length && (read = pipe.Read(b, total, b.Length - total)) > 0) total += read;
                        if (total < b.Length) continue;
                        Answer(b, reportDir, log);
                        pipe.Write(b, 0, b.Length);
                        pipe.Flush();
                    }
                    catch (Exception ex)
                    {
                        Log(log, "request failed: " + ex.Message);
                    }
                }
            }
        }
    }
}
