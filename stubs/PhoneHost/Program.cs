// The phone's part: starts a phone app through the stand-in runtime (stubs/WindowsPhone).
using System;

namespace PhoneHost
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            Console.Error.WriteLine("usage: PhoneHost APP.dll [URI]");
            return 2;
        }
    }
}
