// Stand-in for Microsoft.Phone.Controls.PhoneApplicationFrame: the app's root frame that shows and navigates its pages.
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Markup;
using System.Windows.Navigation;

namespace Microsoft.Phone.Controls
{
    public partial class PhoneApplicationFrame : ContentControl
    {
        // a page left for another, with the URI it was reached by
        sealed class JournalEntry
        {
            internal PhoneApplicationPage Page;
            internal Uri Uri;
        }

        readonly Stack<JournalEntry> _backStack = new Stack<JournalEntry>();
        readonly NavigationService _service;

        // the frame the app created last: the one the phone navigates (see HostPhone)
        internal static PhoneApplicationFrame Current;

        public PhoneApplicationFrame()
        {
            _service = new NavigationService(this);
            Orientation = PageOrientation.PortraitUp;
            Current = this;
        }

        public bool CanGoBack
        {
            get { return _backStack.Count > 0; }
        }

        public Uri CurrentSource { get; private set; }
        public PageOrientation Orientation { get; private set; }

        public event EventHandler<OrientationChangedEventArgs> OrientationChanged;
        public event NavigatedEventHandler Navigated;
        public event NavigatingCancelEventHandler Navigating;
        public event NavigationFailedEventHandler NavigationFailed;

        // Navigation runs from the dispatcher queue, after the caller's code has returned.
        public bool Navigate(Uri source)
        {
            Dispatcher.BeginInvoke(new Action(() => NavigateNow(source)));
            return true;
        }

        public void GoBack()
        {
            if (!CanGoBack)
                throw new InvalidOperationException("There is no page to go back to.");
            Dispatcher.BeginInvoke(new Action(GoBackNow));
        }

        internal PhoneApplicationPage CurrentPage
        {
            get { return Content as PhoneApplicationPage; }
        }

        void NavigateNow(Uri source)
        {
            if (!NavigatingAllowed(source, NavigationMode.New))
                return;
            PhoneApplicationPage page;
            try
            {
                page = CreatePage(source);
            }
            catch (Exception ex)
            {
                var failed = new NavigationFailedEventArgs(source, ex);
                if (NavigationFailed != null)
                    NavigationFailed(this, failed);
                if (!failed.Handled)
                    throw new InvalidOperationException("Navigation to " + source + " failed: " + ex.Message, ex);
                return;
            }
            if (CurrentPage != null)
                _backStack.Push(new JournalEntry { Page = CurrentPage, Uri = CurrentSource });
            Show(page, source, NavigationMode.New);
        }

        void GoBackNow()
        {
            JournalEntry entry = _backStack.Peek();
            if (!NavigatingAllowed(entry.Uri, NavigationMode.Back))
                return;
            _backStack.Pop();
            Show(entry.Page, entry.Uri, NavigationMode.Back);
        }

        bool NavigatingAllowed(Uri source, NavigationMode mode)
        {
            var e = new NavigatingCancelEventArgs(source, mode);
            if (Navigating != null)
                Navigating(this, e);
            if (!e.Cancel && CurrentPage != null)
                CurrentPage.NavigatingFrom(e);
            return !e.Cancel;
        }

        void Show(PhoneApplicationPage page, Uri source, NavigationMode mode)
        {
            var e = new NavigationEventArgs(page, source, mode);
            if (CurrentPage != null)
                CurrentPage.NavigatedFrom(e);
            page.NavigationService = _service;
            page.NavigationContext = new NavigationContext(ParseQuery(source));
            CurrentSource = source;
            Content = page;
            if (Navigated != null)
                Navigated(this, e);
            page.NavigatedTo(e);
        }

        // The page of a URI: the x:Class of the app's XAML at that path, or else the page class named
        // like the file.
        static PhoneApplicationPage CreatePage(Uri source)
        {
            string path = source.OriginalString;
            int query = path.IndexOf('?');
            if (query >= 0)
                path = path.Substring(0, query);
            Assembly app = Application.Current.GetType().Assembly;
            string xaml = XamlResources.ReadText(new Uri(path, UriKind.RelativeOrAbsolute), app);
            Type type = null;
            if (xaml != null)
            {
                string name = XamlLoader.ReadClassName(xaml);
                if (name != null)
                    type = FindType(app, name, name.Substring(name.LastIndexOf('.') + 1));
            }
            else
            {
                string name = System.IO.Path.GetFileNameWithoutExtension(path);
                type = FindType(app, null, name);
            }
            if (type == null || !typeof(PhoneApplicationPage).IsAssignableFrom(type))
                throw new InvalidOperationException("No page is found at the URI '" + source + "'.");
            try
            {
                return (PhoneApplicationPage)Activator.CreateInstance(type);
            }
            catch (TargetInvocationException ex)
            {
                ExceptionDispatchInfo.Capture(ex.InnerException).Throw();
                throw;
            }
        }

        static Type FindType(Assembly app, string fullName, string name)
        {
            if (fullName != null)
            {
                Type type = app.GetType(fullName);
                if (type != null)
                    return type;
            }
            foreach (Type type in app.GetTypes())
            {
                if (type.Name == name && (fullName == null || type.FullName.EndsWith("." + fullName, StringComparison.Ordinal)))
                    return type;
            }
            return null;
        }

        static IDictionary<string, string> ParseQuery(Uri source)
        {
            var query = new Dictionary<string, string>();
            string s = source.OriginalString;
            int start = s.IndexOf('?');
            if (start < 0)
                return query;
            foreach (string pair in s.Substring(start + 1).Split('&'))
            {
                if (pair.Length == 0)
                    continue;
                int eq = pair.IndexOf('=');
                string key = eq < 0 ? pair : pair.Substring(0, eq);
                string value = eq < 0 ? "" : pair.Substring(eq + 1);
                query[Uri.UnescapeDataString(key)] = Uri.UnescapeDataString(value);
            }
            return query;
        }

        // The phone's back key: the page may cancel it; otherwise the frame goes back. False when there is
        // no page to go back to, so the app closes.
        internal bool BackKey()
        {
            var e = new System.ComponentModel.CancelEventArgs();
            if (CurrentPage != null)
                CurrentPage.BackKey(e);
            if (e.Cancel)
                return true;
            if (!CanGoBack)
                return false;
            GoBack();
            return true;
        }
    }
}
