// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: MessageBox (records what it was asked to show).
using System.Collections.Generic;

namespace System.Windows
{
    public sealed partial class MessageBox
    {
        MessageBox() { }

        /// <summary>Stand-in: every message shown, in order ("caption: text" or just the text). The host prints it.</summary>
        public static readonly List<string> Shown = new List<string>();

        /// <summary>Stand-in: raised with the recorded line each time a message is shown.</summary>
        public static event Action<string> ShownMessage;

        /// <summary>Stand-in: the answer Show gives (OK unless a host or test sets it).</summary>
        public static MessageBoxResult NextResult = MessageBoxResult.OK;

        public static MessageBoxResult Show(string messageBoxText) { return Show(messageBoxText, null, MessageBoxButton.OK); }

        public static MessageBoxResult Show(string messageBoxText, string caption, MessageBoxButton button)
        {
            var line = string.IsNullOrEmpty(caption) ? messageBoxText : caption + ": " + messageBoxText;
            Shown.Add(line);
            var h = ShownMessage;
            if (h != null) h(line);
            return button == MessageBoxButton.OK ? MessageBoxResult.OK : NextResult;
        }
    }
}
