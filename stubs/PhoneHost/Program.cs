// The phone's part: starts a phone app through the stand-in runtime (stubs/WindowsPhone), prints its screen as
// text and passes the commands read from standard input.
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Windows;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Navigation;
using System.Windows.Threading;
using Microsoft.Phone.Controls;
using Microsoft.Phone.Shell;

namespace PhoneHost
{
    public static class Program
    {
        const double ScreenWidth = 480;
        const double ScreenHeight = 800;

        static NavigationFailedEventArgs _failure;
        static int _messagesShown;

        public static int Main(string[] args)
        {
            if (args.Length < 1 || args.Length > 2)
            {
                Console.Error.WriteLine("usage: PhoneHost APP.dll [URI]");
                return 2;
            }
            try
            {
                return Run(args[0], args.Length > 1 ? args[1] : null);
            }
            catch (Exception ex)
            {
                PrintError(ex);
                return 1;
            }
        }

        static int Run(string appPath, string startUri)
        {
            Assembly app = LoadApp(appPath);
            Type appType = app.GetTypes().FirstOrDefault(t => typeof(Application).IsAssignableFrom(t) && !t.IsAbstract);
            if (appType == null)
                throw new InvalidOperationException(app.GetName().Name + " has no Application class.");
            Create(appType);
            HostPhone.Launch();
            Uri start = startUri != null ? new Uri(startUri, UriKind.RelativeOrAbsolute) : HostPhone.StartPage(app);
            if (start == null)
                throw new InvalidOperationException(app.GetName().Name + " embeds no WMAppManifest.xml with a DefaultTask, and no start URI was given.");
            PhoneApplicationFrame frame = HostPhone.Frame;
            if (frame == null)
                throw new InvalidOperationException(appType.Name + " created no PhoneApplicationFrame.");
            frame.NavigationFailed += (sender, e) => _failure = e;
            frame.Navigate(start);
            if (!Settle())
                return 1;
            Show();

            string line;
            while ((line = Console.ReadLine()) != null)
            {
                line = line.Trim();
                if (line.Length == 0)
                    continue;
                Console.WriteLine("> " + line);
                PhoneApplicationPage page = HostPhone.Page;
                try
                {
                    if (!Execute(line))
                        return 0;
                    if (!Settle())
                        return 1;
                }
                catch (Exception ex) when (HandledByApp(ex))
                {
                }
                if (HostPhone.Page != page)
                    Show();
                else
                    PrintReports();
            }
            HostPhone.Close();
            return 0;
        }

        // The app's assembly; the ones it references are found beside it.
        static Assembly LoadApp(string appPath)
        {
            string path = Path.GetFullPath(appPath);
            string folder = Path.GetDirectoryName(path);
            AppDomain.CurrentDomain.AssemblyResolve += (sender, e) =>
            {
                string candidate = Path.Combine(folder, new AssemblyName(e.Name).Name + ".dll");
                return File.Exists(candidate) ? Assembly.LoadFrom(candidate) : null;
            };
            return Assembly.LoadFrom(path);
        }

        static void Create(Type type)
        {
            try
            {
                Activator.CreateInstance(type);
            }
            catch (TargetInvocationException ex)
            {
                ExceptionDispatchInfo.Capture(ex.InnerException).Throw();
            }
        }

        // One command; false when the app has ended.
        static bool Execute(string line)
        {
            string[] words = line.Split(new[] { ' ' }, 2);
            string command = words[0].ToLowerInvariant();
            string rest = words.Length > 1 ? words[1].Trim() : "";
            double[] n = Numbers(rest);
            UIElement root = Application.Current.RootVisual;
            switch (command)
            {
                case "show":
                    Show();
                    return true;
                case "tap":
                    if (n != null && n.Length == 2)
                        HostInput.Tap(root, n[0], n[1]);
                    else
                        TapName(root, rest);
                    return true;
                case "doubletap":
                    if (Expect(n, 2, "doubletap X Y"))
                        HostInput.DoubleTap(root, n[0], n[1]);
                    return true;
                case "drag":
                    if (Expect(n, 4, "drag X Y DX DY"))
                        HostInput.Drag(root, n[0], n[1], n[2], n[3]);
                    return true;
                case "flick":
                    if (Expect(n, 4, "flick X Y VX VY"))
                        HostInput.Flick(root, n[0], n[1], n[2], n[3]);
                    return true;
                case "type":
                    HostInput.Type(rest);
                    return true;
                case "key":
                    Key key;
                    if (Enum.TryParse(rest, true, out key))
                        HostInput.Key(key);
                    else
                        Console.WriteLine("no key named " + rest);
                    return true;
                case "appbar":
                    if (Expect(n, 1, "appbar N") && !HostPhone.TapAppBarButton((int)n[0] - 1))
                        Console.WriteLine("no application bar button " + rest);
                    return true;
                case "menu":
                    if (Expect(n, 1, "menu N") && !HostPhone.TapAppBarMenuItem((int)n[0] - 1))
                        Console.WriteLine("no menu item " + rest);
                    return true;
                case "back":
                    if (HostPhone.Back())
                        return true;
                    Console.WriteLine("the app closed");
                    return false;
                case "away":
                    HostPhone.Deactivate();
                    HostPhone.Activate();
                    Console.WriteLine("the app went to the background and came back (Deactivated, Activated)");
                    return true;
                case "wait":
                    if (Expect(n, 1, "wait MS"))
                        HostClock.Advance(TimeSpan.FromMilliseconds(n[0]));
                    return true;
                case "quit":
                    HostPhone.Close();
                    return false;
            }
            Console.WriteLine("unknown command: " + command + " (show, tap NAME, tap X Y, doubletap X Y, drag X Y DX DY, flick X Y VX VY, type TEXT, key NAME, appbar N, menu N, back, away, wait MS, quit)");
            return true;
        }

        static double[] Numbers(string s)
        {
            string[] words = s.Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
            var numbers = new double[words.Length];
            for (int i = 0; i < words.Length; i++)
            {
                if (!double.TryParse(words[i], NumberStyles.Float, CultureInfo.InvariantCulture, out numbers[i]))
                    return null;
            }
            return numbers;
        }

        static bool Expect(double[] numbers, int count, string usage)
        {
            if (numbers != null && numbers.Length == count)
                return true;
            Console.WriteLine("usage: " + usage);
            return false;
        }

        // Taps the middle of the first visible element of that name.
        static void TapName(UIElement root, string name)
        {
            var element = Find(root, name);
            if (element == null)
            {
                Console.WriteLine("no visible element named " + name);
                return;
            }
            Rect bounds = Bounds(element, root);
            HostInput.Tap(root, bounds.X + bounds.Width / 2, bounds.Y + bounds.Height / 2);
        }

        static FrameworkElement Find(UIElement element, string name)
        {
            if (element.Visibility != Visibility.Visible)
                return null;
            var fe = element as FrameworkElement;
            if (fe != null && fe.Name == name)
                return fe;
            for (int i = 0; i < VisualTreeHelper.GetChildrenCount(element); i++)
            {
                var found = Find(VisualTreeHelper.GetChild(element, i) as UIElement, name);
                if (found != null)
                    return found;
            }
            return null;
        }

        // Runs queued work and lays the screen out; false (after printing it) when a navigation failed.
        static bool Settle()
        {
            // Runs exactly two passes of queued work and layout, and does not loop until nothing
            // is left to do. Work queued, or layout invalidated, during the second pass waits for
            // the Settle after the next command. On the phone, Silverlight's layout runs until the
            // tree is clean.
            for (int pass = 0; pass < 2; pass++)
            {
                HostClock.RunPending();
                UIElement root = Application.Current.RootVisual;
                if (root != null)
                {
                    root.Measure(new Size(ScreenWidth, ScreenHeight));
                    root.Arrange(new Rect(0, 0, ScreenWidth, ScreenHeight));
                }
            }
            if (_failure == null)
                return true;
            Console.WriteLine("navigation to " + _failure.Uri + " failed");
            PrintError(_failure.Exception);
            return false;
        }

        #region screen

        static void Show()
        {
            PhoneApplicationPage page = HostPhone.Page;
            Console.WriteLine("screen " + ScreenWidth + "x" + ScreenHeight + (page == null ? "" : ", page " + page.GetType().FullName + " (" + HostPhone.Frame.CurrentSource + ")"));
            UIElement root = Application.Current.RootVisual;
            if (root != null)
                Print(root, root, 1);
            foreach (var popup in VisualTreeHelper.GetOpenPopups())
            {
                Console.WriteLine("popup (" + Number(popup.HorizontalOffset) + "," + Number(popup.VerticalOffset) + ")");
                Print(popup.Child, popup.Child, 1);
            }
            IApplicationBar bar = page == null ? null : page.ApplicationBar;
            if (bar != null && bar.IsVisible)
            {
                Console.WriteLine("application bar");
                for (int i = 0; i < bar.Buttons.Count; i++)
                    Console.WriteLine("  appbar " + (i + 1) + ": " + Item(bar.Buttons[i]));
                for (int i = 0; bar.IsMenuEnabled && i < bar.MenuItems.Count; i++)
                    Console.WriteLine("  menu " + (i + 1) + ": " + Item(bar.MenuItems[i]));
            }
            PrintReports();
        }

        static string Item(object item)
        {
            var menuItem = item as IApplicationBarMenuItem;
            return menuItem == null ? "?" : Quote(menuItem.Text) + (menuItem.IsEnabled ? "" : " (disabled)");
        }

        // Each visible element: type, name, bounds on the screen and text, indented by depth.
        static void Print(UIElement element, UIElement root, int depth)
        {
            if (element == null || element.Visibility != Visibility.Visible)
                return;
            var fe = element as FrameworkElement;
            Rect b = Bounds(element, root);
            string line = new string(' ', depth * 2) + element.GetType().Name
                + (fe != null && !string.IsNullOrEmpty(fe.Name) ? " #" + fe.Name : "")
                + " (" + Number(b.X) + "," + Number(b.Y) + " " + Number(b.Width) + "x" + Number(b.Height) + ")";
            PropertyInfo text = element.GetType().GetProperty("Text", typeof(string));
            string value = text == null ? null : (string)text.GetValue(element);
            if (!string.IsNullOrEmpty(value))
                line += " " + Quote(value);
            line += Background(element);
            var toggle = element as System.Windows.Controls.Primitives.ToggleButton;
            if (toggle != null)
                line += toggle.IsChecked == null ? " [-]" : toggle.IsChecked.Value ? " [x]" : " [ ]";
            Console.WriteLine(line);
            for (int i = 0; i < VisualTreeHelper.GetChildrenCount(element); i++)
                Print(VisualTreeHelper.GetChild(element, i) as UIElement, root, depth + 1);
        }

        // " bg=#AARRGGBB" for a border, panel or control with a visible solid background
        static string Background(UIElement element)
        {
            PropertyInfo property = element.GetType().GetProperty("Background", typeof(Brush));
            var brush = property == null ? null : property.GetValue(element) as SolidColorBrush;
            if (brush == null || brush.Color.A == 0)
                return "";
            Color c = brush.Color;
            return " bg=#" + c.A.ToString("X2") + c.R.ToString("X2") + c.G.ToString("X2") + c.B.ToString("X2");
        }

        static Rect Bounds(UIElement element, UIElement root)
        {
            Point origin = element.TransformToVisual(root).Transform(new Point(0, 0));
            return new Rect(origin.X, origin.Y, element.RenderSize.Width, element.RenderSize.Height);
        }

        static string Number(double value)
        {
            return value.ToString("0.##", CultureInfo.InvariantCulture);
        }

        static string Quote(string text)
        {
            return "\"" + (text ?? "").Replace("\n", "\\n") + "\"";
        }

        // messages, prompts and tasks the app showed since the last print
        static void PrintReports()
        {
            for (; _messagesShown < MessageBox.Shown.Count; _messagesShown++)
                Console.WriteLine("message: " + MessageBox.Shown[_messagesShown]);
            foreach (string line in HostReport.Take())
                Console.WriteLine("shown: " + line);
        }

        #endregion

        // Like the phone, offers an escaping exception to Application.UnhandledException; a failed navigation
        // is never handled.
        static bool HandledByApp(Exception ex)
        {
            ex = Unwrap(ex);
            if (_failure != null || !Application.Current.RaiseUnhandledException(ex))
                return false;
            Console.WriteLine("the app handled: " + ex.GetType().FullName + ": " + ex.Message);
            return true;
        }

        static Exception Unwrap(Exception ex)
        {
            while (ex is TargetInvocationException && ex.InnerException != null)
                ex = ex.InnerException;
            return ex;
        }

        static void PrintError(Exception ex)
        {
            Console.WriteLine("error: " + Unwrap(ex));
        }
    }
}
