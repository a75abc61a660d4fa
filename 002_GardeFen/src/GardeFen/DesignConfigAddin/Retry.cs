/*
 * Calls an action up to maxAttemptCount times, sleeping retryInterval before each retry, and
 * throws an AggregateException holding every caught exception if all attempts fail.
 */
using System;
using System.Collections.Generic;

namespace GardeFen.DesignConfigAddin
{
	static class Retry
	{
		public static void Do(
			Action action,
			TimeSpan retryInterval,
			int maxAttemptCount = 3)
		{
			Do<object>(() =>
			{
				action();
				return null;
			}, retryInterval, maxAttemptCount);
		}

		public static T Do<T>(
			Func<T> action,
			TimeSpan retryInterval,
			int maxAttemptCount = 3)
		{
			var exceptions = new List<Exception>();

			// E.g. 3 attempts sleep twice; a count of zero or less throws an empty
			// AggregateException without calling the action.
			for (int attempted = 0; attempted < maxAttemptCount; attempted++)
			{
				try
				{
					if (attempted > 0)
					{
						System.Threading.Thread.Sleep(retryInterval);
					}
					return action();
				}
				catch (Exception ex)
				{
					exceptions.Add(ex);
				}
			}
			throw new AggregateException(exceptions);
		}
	}
}
