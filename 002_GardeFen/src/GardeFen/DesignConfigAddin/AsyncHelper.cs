/*
 * Blocks the caller until an async delegate, started on the thread pool, completes, so its awaits
 * do not capture the caller's synchronization context.
 */
using System;
using System.Threading;
using System.Threading.Tasks;

namespace GardeFen.DesignConfigAddin
{
	static class AsyncHelper
	{
		private static readonly TaskFactory _myTaskFactory = new TaskFactory(CancellationToken.None, TaskCreationOptions.None, TaskContinuationOptions.None, TaskScheduler.Default);
		
		public static TResult RunSync<TResult> (Func<Task<TResult>> func)
        {
            // Unwrap exposes the inner task; GetResult rethrows its exception directly instead of
            // wrapping it in an AggregateException.
            return _myTaskFactory.StartNew<Task<TResult>>(func).Unwrap<TResult>().GetAwaiter().GetResult();
        }

		public static void RunSync(Func<Task> func)
		{
			_myTaskFactory.StartNew<Task>(func).Unwrap().GetAwaiter().GetResult();
		}
	}
}
