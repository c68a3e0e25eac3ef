// Stand-in specific (no phone counterpart): what the app showed or started (messages, prompts, launchers,
// tasks), collected for the host, which prints and clears it after each command.
using System.Collections.Generic;

namespace Microsoft.Phone.Shell
{
    public static partial class HostReport
    {
        static readonly List<string> _lines = new List<string>();

        /// <summary>Records one line, e.g. "EmailComposeTask.Show To=a@b.c".</summary>
        public static void Add(string line)
        {
            _lines.Add(line);
        }

        /// <summary>The lines recorded since the last call, oldest first.</summary>
        public static IList<string> Take()
        {
            var lines = new List<string>(_lines);
            _lines.Clear();
            return lines;
        }
    }
}
