using System;
using System.Threading.Tasks;

namespace LorlaVel.POSConnector.Core
{
	/// <summary>
	/// Counts the deferrals handed out by an <see cref="AsyncEventArgs"/>; the raiser's wait ends
	/// when every deferral has been disposed.
	/// </summary>
	internal sealed class DeferralManager
	{
		readonly AsyncCountdownEvent _count = new AsyncCountdownEvent(1);

		public IDisposable GetDeferral()
		{
			_count.AddCount();
			return new Deferral(_count);
		}

		public Task SignalAndWaitAsync()
		{
			_count.Signal();
			return _count.WaitAsync();
		}

		sealed class Deferral : IDisposable
		{
			AsyncCountdownEvent _count;

			public Deferral(AsyncCountdownEvent count)
			{
				_count = count;
			}

			public void Dispose()
			{
				_count?.Signal();
				_count = null;
			}
		}
	}
}
