using System;
using System.Threading;
using System.Windows.Forms;

namespace LorlaVel.Tests.Core
{
    /// <summary>
    /// Runs the awaits of the screens on the test's own thread. Mono's WinForms context posts to
    /// the thread of the first form of the process, which an earlier test on another thread may
    /// have left; this one posts through a control of the current thread, so the continuations run
    /// in whatever message loop the thread is in (a pump or a modal dialog).
    /// </summary>
    public sealed class UiContext : SynchronizationContext, IDisposable
    {
        readonly Control _control = new Control();
        readonly SynchronizationContext _previous = Current;
        readonly bool _autoInstall = WindowsFormsSynchronizationContext.AutoInstall;

        public UiContext()
        {
            _control.CreateControl();
            WindowsFormsSynchronizationContext.AutoInstall = false;
            SetSynchronizationContext(this);
        }

        public override void Post(SendOrPostCallback d, object state) => _control.BeginInvoke(d, state);

        public override void Send(SendOrPostCallback d, object state) => _control.Invoke(d, state);

        public override SynchronizationContext CreateCopy() => this;

        public void Dispose()
        {
            SetSynchronizationContext(_previous);
            WindowsFormsSynchronizationContext.AutoInstall = _autoInstall;
            _control.Dispose();
        }
    }
}
