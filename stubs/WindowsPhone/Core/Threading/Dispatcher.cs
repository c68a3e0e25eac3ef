// Stand-in for part of the Windows Phone 7.1 Silverlight runtime: Dispatcher (one UI thread, a queue the host drains).
using System.Collections.Generic;

namespace System.Windows.Threading
{
    public sealed partial class Dispatcher
    {
        internal static readonly Dispatcher Current = new Dispatcher();
        readonly Queue<DispatcherOperation> _queue = new Queue<DispatcherOperation>();

        Dispatcher() { }

        /// <summary>
        /// Always true in this stub; Silverlight returns false when called from a thread other than
        /// the UI thread.
        /// </summary>
        public bool CheckAccess() { return true; }

        /// <summary>
        /// Queued work runs only when the host drains the queue, not on its own as in Silverlight.
        /// </summary>
        public DispatcherOperation BeginInvoke(Action a) { return Enqueue(a, null); }

        public DispatcherOperation BeginInvoke(Delegate d, params object[] args) { return Enqueue(d, args); }

        DispatcherOperation Enqueue(Delegate d, object[] args)
        {
            var op = new DispatcherOperation(d, args);
            lock (_queue) _queue.Enqueue(op);
            return op;
        }

        /// <summary>Runs queued work, including work queued while running, until the queue is empty.</summary>
        internal void Drain()
        {
            for (int guard = 0; guard < 100000; guard++)
            {
                DispatcherOperation op;
                lock (_queue)
                {
                    if (_queue.Count == 0) return;
                    op = _queue.Dequeue();
                }
                op.Run();
            }
        }
    }

    public sealed partial class DispatcherOperation
    {
        readonly Delegate _d;
        readonly object[] _args;
        internal DispatcherOperation(Delegate d, object[] args) { _d = d; _args = args; }
        internal void Run()
        {
            try { _d.DynamicInvoke(_args == null || _args.Length == 0 ? null : _args); }
            catch (System.Reflection.TargetInvocationException e) { System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(e.InnerException).Throw(); }
        }
    }
}
