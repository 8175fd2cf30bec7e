/*
 * An awaitable countdown: WaitAsync hands out one task that completes when the count is signalled
 * down to exactly zero, and every change goes through a compare-and-swap loop in ModifyCount. Zero
 * is final, since any further change is then refused, so the task completes at most once; with an
 * initial count of 0 it never completes.
 */
using System;
using System.Diagnostics;
using System.Threading;
using System.Threading.Tasks;

namespace LorlaVel.POSConnector.Core
{
	[DebuggerDisplay("Id = {Id}, CurrentCount = {_count}")]
	[DebuggerTypeProxy(typeof(DebugView))]
	public sealed class AsyncCountdownEvent
	{
		[DebuggerNonUserCode]
		sealed class DebugView
		{
			readonly AsyncCountdownEvent _countdownEvent;

			public DebugView(AsyncCountdownEvent countdownEvent)
			{
				_countdownEvent = countdownEvent;
			}

			public int Id => _countdownEvent.Id;
			public int CurrentCount => _countdownEvent.CurrentCount;
			public Task Task => _countdownEvent._tcs.Task;
		}

		readonly TaskCompletionSource<object> _tcs;
		readonly CancellationToken? _cancelToken;
		private int _count;

		public AsyncCountdownEvent(int initialCount = 1, CancellationToken? cancelToken = null)
		{
			_tcs = new TaskCompletionSource<object>();
			_cancelToken = cancelToken;
			_count = initialCount;
		}

		public int Id => _tcs.Task.Id;

		public int CurrentCount
		{
			get
			{
				// Compare-and-exchange of 0 with 0 serves as an atomic read that leaves the value
				// unchanged.
				var count = Interlocked.CompareExchange(ref _count, 0, 0);
				return count;
			}
		}

		public Task WaitAsync()
		{
			return _tcs.Task;
		}

		bool ModifyCount(int count)
		{
			// Retries when another thread changed the count between the read and the swap.
			// Example: from a count of 3, TrySignal(2) swaps to 1 and returns true; a second
			// TrySignal(2) would give -1, so it returns false and leaves the count at 1.
			while (true)
			{
				_cancelToken?.ThrowIfCancellationRequested();
				var oldValue = CurrentCount;
				if (oldValue == 0) return false;
				var newValue = oldValue + count;
				if (newValue < 0) return false;
				if (Interlocked.CompareExchange(ref _count, newValue, oldValue) == oldValue)
				{
					if (newValue == 0)
						_tcs.SetResult(null);
					return true;
				}
			}
		}

		public bool TrySignal(int count = 1)
		{
			return ModifyCount(-count);
		}

		public bool TryAddCount(int count = 1)
		{
			return ModifyCount(count);
		}

		public void Signal(int count = 1)
		{
			if (!TrySignal(count))
				throw new InvalidOperationException("Cannot decrement count.");
		}

		public void AddCount(int count = 1)
		{
			if (!TryAddCount(count))
				throw new InvalidOperationException("Cannot increment count.");
		}
	}
}
