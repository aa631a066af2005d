// Stand-in for the maker's QUAVOVEXLogging library, which no part holds and no registry serves.
// Only the members the parts call: WriteLogEntry for a message or an exception, and a trace
// listener that writes the entries to a log file (QUAVOVEXLogging.log in %TEMP%, or LogFile).
using System;
using System.Diagnostics;
using System.IO;

namespace QUAVOVEXLogging
{
    public class Logging
    {
        // Upper-case names serve C# callers; Visual Basic callers bind to them whatever the case.
        public enum enumItemSeverity
        {
            Information, WARNING, ERROR, Debug, ErrorExpected, ProductionError, Critical, ERR,
            ErrorItem, Error_Operational, Exception, Failure, Message, eError, ACTION
        }

        private static TextWriterTraceListener s_listener;

        public static string LogFile { get; set; } = Path.Combine(Path.GetTempPath(), "QUAVOVEXLogging.log");

        public static void InitialiseTraceListener()
        {
            if (s_listener != null) return;
            s_listener = new TextWriterTraceListener(LogFile, "QUAVOVEXLogging");
            Trace.Listeners.Add(s_listener);
            Trace.AutoFlush = true;
        }

        public static void DisposeTraceListener()
        {
            if (s_listener == null) return;
            Trace.Listeners.Remove(s_listener);
            s_listener.Flush();
            s_listener.Dispose();
            s_listener = null;
        }

        public static void WriteLogEntry(enumItemSeverity severity, string message)
        {
            var caller = new StackFrame(1).GetMethod();
            string where = caller == null ? "" : caller.DeclaringType?.FullName + "." + caller.Name;
            Trace.WriteLine(string.Format("[{0}] [{1}] [{2}] {3}", DateTime.Now, severity, where, message));
        }

        public static void WriteLogEntry(System.Exception ex)
        {
            WriteLogEntry(enumItemSeverity.Exception, ex.ToString());
        }
    }
}
