/*
 * Picks a primary or secondary service instance through a small state machine, creating a fresh
 * instance from a factory on every Service read. FailOver switches to the secondary and starts a
 * background loop that tests a primary every 30 seconds until one test passes, then marks it
 * PrimaryReady. Callers keep getting the secondary until EnableReadyPrimary switches back. The
 * state is a plain field shared with that loop.
 */
using System;
using System.Threading.Tasks;

namespace LorlaVel.POSConnector.Core
{
	//represents a web service that can fail over to a secondary service
	public class ServiceFailover<T>
	{
		readonly Func<T> _createPrimary;
		readonly Func<T> _createSecondary;
		readonly Func<T, Task<bool>> _testPrimaryAsync;
		T _primary;

		public enum FailoverState
		{
			Disabled,
			Primary,
			Secondary,
			PrimaryReady
		}

		FailoverState _state;

		T PrimaryService => _createPrimary();

		public bool Primary => _state == FailoverState.Primary;

		public bool Online => _state != FailoverState.Disabled;

		public ServiceFailover(Func<T> createPrimary, Func<T> createSecondary, Func<T, Task<bool>> testPrimaryAsync)
		{
			_createPrimary = createPrimary;
			_createSecondary = createSecondary;
			_testPrimaryAsync = testPrimaryAsync;
		}

		public T Service
		{
			get
			{
				switch (_state)
				{
					// Reading Service while disabled re-enables the primary.
					case FailoverState.Disabled:
						_state = FailoverState.Primary;
						return PrimaryService;

					case FailoverState.Primary:
						return PrimaryService;

					case FailoverState.Secondary:
					case FailoverState.PrimaryReady:
						return _createSecondary();

					default:
						return default(T);
				}
			}
		}

		public void Disable()
		{
			_primary = default(T);
			_state = FailoverState.Disabled;
		}

		public void FailOver()
		{
			_state = FailoverState.Secondary;
			Task.Run(()=>EnablePrimaryTestAsync());
		}

		public void EnableReadyPrimary()
		{
			if (_state == FailoverState.PrimaryReady)
			{
				_state = FailoverState.Primary;
			}
		}

		async Task EnablePrimaryTestAsync()
		{
			// The loop also stops once Reset sets Primary before a test passes.
			while (_state != FailoverState.Primary)
			{
				if (await _testPrimaryAsync(PrimaryService).ConfigureAwait(false))
				{
					_state = FailoverState.PrimaryReady;
					break;
				}
				await Task.Delay(TimeSpan.FromSeconds(30)).ConfigureAwait(false);
			}
		}

		public void Reset()
		{
			_primary = default(T);
			_state = FailoverState.Primary;
		}
	}
}
