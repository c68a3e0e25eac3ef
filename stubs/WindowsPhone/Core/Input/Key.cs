// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: Key, ModifierKeys, Keyboard, KeyEventArgs.
namespace System.Windows.Input
{
    public enum Key
    {
        None = 0, Back = 1, Tab = 2, Enter = 3, Shift = 4, Ctrl = 5, Alt = 6, CapsLock = 7, Escape = 8, Space = 9,
        PageUp = 10, PageDown = 11, End = 12, Home = 13, Left = 14, Up = 15, Right = 16, Down = 17, Insert = 18, Delete = 19,
        D0 = 20, D1, D2, D3, D4, D5, D6, D7, D8, D9,
        A = 30, B, C, D, E, F, G, H, I, J, K, L, M, N, O, P, Q, R, S, T, U, V, W, X, Y, Z,
        F1 = 56, F2, F3, F4, F5, F6, F7, F8, F9, F10, F11, F12,
        NumPad0 = 68, NumPad1, NumPad2, NumPad3, NumPad4, NumPad5, NumPad6, NumPad7, NumPad8, NumPad9,
        Multiply = 78, Add = 79, Subtract = 80, Decimal = 81, Divide = 82,
        Unknown = 255
    }

    [Flags]
    public enum ModifierKeys { None = 0, Alt = 1, Control = 2, Shift = 4, Windows = 8, Apple = 8 }

    public static partial class Keyboard
    {
        /// <summary>The modifier keys held down (stand-in: settable by the host or a test).</summary>
        public static ModifierKeys Modifiers { get; set; }
    }

    public partial class KeyEventArgs : RoutedEventArgs
    {
        public KeyEventArgs() { }
        /// <summary>
        /// PlatformKeyCode holds whatever number the caller passes. HostInput passes the Key value
        /// for Key and the typed character's code for Type. The real runtime instead reports the
        /// operating system's own key code here.
        /// </summary>
        internal KeyEventArgs(Key key, int platformKeyCode) { Key = key; PlatformKeyCode = platformKeyCode; }
        public Key Key { get; private set; }
        public int PlatformKeyCode { get; private set; }
        public bool Handled { get { return HandledCore; } set { HandledCore = value; } }
    }

    public delegate void KeyEventHandler(object sender, KeyEventArgs e);
}
