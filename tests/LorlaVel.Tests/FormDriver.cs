using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace LorlaVel.Tests
{
    /// <summary>
    /// Drives the dialogs the program opens as a person would: before the code under test runs, queue what to do
    /// with each form as it appears (fill its fields, click its button). A WinForms timer on the test's thread
    /// runs inside the dialogs' message loops, finds the open form and acts on it.
    /// </summary>
    public sealed class FormDriver : IDisposable
    {
        readonly Queue<KeyValuePair<Type, Action<Form>>> _steps = new Queue<KeyValuePair<Type, Action<Form>>>();
        readonly Timer _timer = new Timer { Interval = 50 };
        public readonly List<string> Seen = new List<string>();

        public FormDriver()
        {
            _timer.Tick += (s, e) => Step();
            _timer.Start();
        }

        /// <summary>Acts on the next form of type T (or a subclass) that is shown.</summary>
        public FormDriver Then<T>(Action<T> action) where T : Form
        {
            _steps.Enqueue(new KeyValuePair<Type, Action<Form>>(typeof(T), f => action((T)f)));
            return this;
        }

        /// <summary>Acts on the next shown form whose type has this name (for forms the test can't name at compile time).</summary>
        public FormDriver Then(string typeName, Action<Form> action)
        {
            _steps.Enqueue(new KeyValuePair<Type, Action<Form>>(null, f => { if (f.GetType().Name != typeName) throw new InvalidOperationException("Expected " + typeName + ", saw " + f.GetType().Name); action(f); }));
            return this;
        }

        public bool Done => _steps.Count == 0;

        void Step()
        {
            if (_steps.Count == 0)
                return;
            var open = Application.OpenForms.Cast<Form>().Where(f => f.Visible).ToList();
            var step = _steps.Peek();
            var form = open.LastOrDefault(f => step.Key == null ? true : step.Key.IsInstanceOfType(f));
            if (form == null)
                return;
            _steps.Dequeue();
            Seen.Add(form.GetType().Name);
            step.Value(form);
        }

        /// <summary>Finds a control of the form by its Name, however deeply nested.</summary>
        /// <summary>Handles the thread's window messages until done says so, for 20 seconds at most.</summary>
        public static void Pump(Func<bool> done)
        {
            var watch = System.Diagnostics.Stopwatch.StartNew();
            while (!done() && watch.Elapsed < TimeSpan.FromSeconds(20))
            {
                Application.DoEvents();
                System.Threading.Thread.Sleep(10);
            }
        }

        public static T Find<T>(Control root, string name) where T : Control =>
            (T)root.Controls.Find(name, true).FirstOrDefault() ?? throw new InvalidOperationException(name + " not found on " + root.GetType().Name);

        public void Dispose()
        {
            _timer.Stop();
            _timer.Dispose();
        }
    }
}
