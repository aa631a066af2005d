// Stand-in for the benchmark timer of the maker's QUAVOVEXSpecificationUtil library, which no
// part holds and no registry serves. Only the members the parts call: BenchMark.Create starts a
// named timer and BenchMark.End stops it and writes the elapsed time to the trace log.
using System.Collections.Generic;
using System.Diagnostics;

namespace QUAVOVEXSpecificationUtil.Benchmarker
{
    public static class BenchMark
    {
        private static readonly Dictionary<string, Stopwatch> s_running = new Dictionary<string, Stopwatch>();

        public static void Create(string name, string detail)
        {
            lock (s_running) s_running[name] = Stopwatch.StartNew();
        }

        /// <summary>Stops the timer and returns its elapsed milliseconds; -1 when no timer of that name runs.</summary>
        public static long End(string name, string detail)
        {
            Stopwatch watch;
            lock (s_running)
            {
                if (!s_running.TryGetValue(name, out watch)) return -1;
                s_running.Remove(name);
            }
            watch.Stop();
            Trace.WriteLine(string.Format("[BenchMark] {0} {1}: {2} ms", name, detail, watch.ElapsedMilliseconds));
            return watch.ElapsedMilliseconds;
        }
    }
}
