// Stand-in for the third-party UPnP stack's Intel.Utilities.WeakEvent, written from 038's callers:
// an event list that holds its listeners weakly and calls each live one with (sender, args...).
using System;
using System.Collections.Generic;
using System.Reflection;

namespace Intel.Utilities
{
    /// <summary>
    /// Each delegate's invocation list becomes entries with a weak target, or none for static
    /// methods. Fire prunes collected targets and invokes outside the lock. It rethrows a
    /// listener's inner exception, which ends the remaining calls.
    /// </summary>
    public class WeakEvent
    {
        private class Entry
        {
            public WeakReference Target;
            public MethodInfo Method;
            public Type DelegateType;
        }

        private readonly List<Entry> entries = new List<Entry>();

        public void Register(Delegate d)
        {
            if (d == null) return;
            lock (entries)
                foreach (Delegate single in d.GetInvocationList())
                    entries.Add(new Entry { Target = single.Target == null ? null : new WeakReference(single.Target), Method = single.Method, DelegateType = single.GetType() });
        }

        public void UnRegister(Delegate d)
        {
            if (d == null) return;
            lock (entries)
                foreach (Delegate single in d.GetInvocationList())
                    entries.RemoveAll(e => e.Method == single.Method && (e.Target == null ? single.Target == null : ReferenceEquals(e.Target.Target, single.Target)));
        }

        /// <summary>Calls every listener that is still alive with the sender followed by args; dead ones are dropped.</summary>
        public void Fire(object sender, params object[] args)
        {
            List<KeyValuePair<object, Entry>> live = new List<KeyValuePair<object, Entry>>();
            lock (entries)
            {
                entries.RemoveAll(e => e.Target != null && !e.Target.IsAlive);
                foreach (Entry e in entries)
                    live.Add(new KeyValuePair<object, Entry>(e.Target == null ? null : e.Target.Target, e));
            }
            object[] all = new object[(args == null ? 1 : args.Length) + 1];
            all[0] = sender;
            if (args == null) all[1] = null; else Array.Copy(args, 0, all, 1, args.Length);
            foreach (KeyValuePair<object, Entry> e in live)
            {
                if (e.Value.Target != null && e.Key == null) continue;
                try
                {
                    e.Value.Method.Invoke(e.Key, all);
                }
                catch (TargetInvocationException ex)
                {
                    System.Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(ex.InnerException).Throw();
                }
            }
        }
    }
}
