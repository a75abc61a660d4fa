/*
 * Retries a COM call while it fails with either of the two listed error codes, sleeping 50 ms
 * between attempts for about maxMilliseconds; any other exception passes straight through.
 */
using System;
using System.Runtime.InteropServices;
using System.Threading;

namespace GardeFen.DesignConfigAddin
{
	static class InteropUtil
	{

		public static T RetryIfRPCCallRejected<T>(Func<T> fn, int maxMilliseconds)
		{
			int sleepMilliseconds = 50;
			int errRpcCallRejected = Convert.ToInt32("0x80010001", 16) ;
			int errWindowsHookContextBeingDeleted = Convert.ToInt32("0x8001010A", 16);
			// E.g. 1000 ms gives 20, so up to 21 calls and 20 sleeps; anything under 50 ms gives a
			// single call.
			int maxCounts = maxMilliseconds / sleepMilliseconds;

			for (int retries = 0; retries <= maxCounts; retries++)
			{
				try
				{
					return fn.Invoke();
				}
				catch (COMException ex)
					when (ex.ErrorCode == errRpcCallRejected || ex.ErrorCode == errWindowsHookContextBeingDeleted)
				{
					if (retries < maxCounts)
						Thread.Sleep(sleepMilliseconds);
					else
						throw ex;
				}
			}
			throw new Exception($"'{nameof(RetryIfRPCCallRejected)}' failed");
		}
	}
}
