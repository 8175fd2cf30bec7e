using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace LorlaVel.Tests.Rms
{
    /// <summary>
    /// Like FormDriver, but each step waits for a form of its own type name, so the wait dialogs
    /// the hooks show on the way (cart calculation, approval) are passed over: Then("MessageBoxForm")
    /// acts on the next message box, whatever is open around it.
    /// </summary>
    sealed class Cashier : IDisposable
    {
        readonly Queue<KeyValuePair<string, Action<Form>>> _steps = new Queue<KeyValuePair<string, Action<Form>>>();
        readonly Timer _timer = new Timer { Interval = 50 };
        readonly HashSet<Form> _done = new HashSet<Form>();

        public Cashier()
        {
            _timer.Tick += (s, e) => Step();
            _timer.Start();
        }

        public Cashier Then(string typeName, Action<Form> action)
        {
            _steps.Enqueue(new KeyValuePair<string, Action<Form>>(typeName, action));
            return this;
        }

        public Cashier Then<T>(Action<T> action) where T : Form => Then(typeof(T).Name, f => action((T)f));

        public bool Done => _steps.Count == 0;

        void Step()
        {
            if (_steps.Count == 0)
                return;
            var step = _steps.Peek();
            var form = Application.OpenForms.Cast<Form>().LastOrDefault(f => f.Visible && f.GetType().Name == step.Key && !_done.Contains(f));
            if (form == null)
                return;
            _steps.Dequeue();
            // A message box answered stays open for a moment; it is not taken for the next step.
            if (step.Key == "MessageBoxForm")
                _done.Add(form);
            step.Value(form);
        }

        public void Dispose()
        {
            _timer.Stop();
            _timer.Dispose();
        }
    }
}
