/*
 * Dispatches a request to its handler through a generic wrapper chosen at run time. Send and
 * CanHandle each use reflection to create a fresh RequestHandlerWrapperImpl closed over the
 * request's runtime type and the response type, then delegate to it. Nothing is cached between
 * calls.
 */
using System;
using System.Collections.Concurrent;
using System.Threading;
using System.Threading.Tasks;
using PartCompare.Application;

namespace PartCompare
{
    public static class BridgeCQRS
    {
        /// <summary>
        /// Because the method is async, a null request surfaces as a faulted task rather than as a
        /// direct throw.
        /// </summary>
        public static async Task<TResponse> Send<TResponse>(IRequest<TResponse> request, CancellationToken ct = default)
        {
            return await GetHandler(request).Handle(request, ct);
        }

        public static bool CanHandle<TResponse>(IRequest<TResponse> request)
        {
            return GetHandler(request).CanHandle(request);
        }

        private static RequestHandlerWrapper<TResponse> GetHandler<TResponse>(IRequest<TResponse> request)
        {
            if (request == null)
            {
                throw new ArgumentNullException(nameof(request));
            }

            var requestType = request.GetType();
            return (RequestHandlerWrapper<TResponse>)Activator.CreateInstance(
                typeof(RequestHandlerWrapperImpl<,>).MakeGenericType(requestType, typeof(TResponse)));
        }
    }
}
