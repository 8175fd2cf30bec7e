/*
 * Event arguments through which handlers take deferrals; the raiser awaits WaitForDeferralAsync,
 * and both go through the instance's single DeferralManager.
 */
using System;
using System.Threading.Tasks;

namespace LorlaVel.POSConnector.Core
{
	public class AsyncEventArgs
	{
		// ReSharper disable once PrivateFieldCanBeConvertedToLocalVariable
		readonly DeferralManager _deferralManager = new DeferralManager();

		public IDisposable GetDeferral()
		{
			return _deferralManager.GetDeferral();
		}

		internal Task WaitForDeferralAsync()
		{
			return _deferralManager.SignalAndWaitAsync();
		}
	}
}
