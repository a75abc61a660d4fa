using System;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Threading.Tasks;

namespace PartCompare.Application
{
    /// <summary>
    /// A request that BridgeCQRS sends to its handler, answered with a TResponse.
    /// </summary>
    public interface IRequest<TResponse>
    {
    }

    /// <summary>
    /// Handles one kind of request. BridgeCQRS finds the handler of a request among the classes of
    /// the loaded assemblies that implement this interface for the request's type.
    /// </summary>
    public interface IRequestHandler<in TRequest, TResponse> where TRequest : IRequest<TResponse>
    {
        Task<TResponse> Handle(TRequest request, CancellationToken cancellationToken);
    }

    public abstract class RequestHandlerWrapper<TResponse>
    {
        public abstract Task<TResponse> Handle(IRequest<TResponse> request, CancellationToken cancellationToken);

        public abstract bool CanHandle(IRequest<TResponse> request);
    }

    /// <summary>
    /// The wrapper for one request type: it looks up the handler class and creates one per call.
    /// </summary>
    public class RequestHandlerWrapperImpl<TRequest, TResponse> : RequestHandlerWrapper<TResponse>
        where TRequest : IRequest<TResponse>
    {
        public override Task<TResponse> Handle(IRequest<TResponse> request, CancellationToken cancellationToken)
        {
            Type handlerType = FindHandlerType();
            if (handlerType == null)
            {
                throw new InvalidOperationException("No handler for request " + typeof(TRequest).FullName);
            }
            var handler = (IRequestHandler<TRequest, TResponse>)Activator.CreateInstance(handlerType);
            return handler.Handle((TRequest)request, cancellationToken);
        }

        public override bool CanHandle(IRequest<TResponse> request)
        {
            return FindHandlerType() != null;
        }

        static Type FindHandlerType()
        {
            Type wanted = typeof(IRequestHandler<TRequest, TResponse>);
            foreach (Assembly assembly in AppDomain.CurrentDomain.GetAssemblies())
            {
                Type[] types;
                try
                {
                    types = assembly.GetTypes();
                }
                catch (ReflectionTypeLoadException e)
                {
                    types = e.Types.Where(t => t != null).ToArray();
                }
                foreach (Type type in types)
                {
                    if (!type.IsAbstract && !type.IsInterface && wanted.IsAssignableFrom(type)
                        && type.GetConstructor(Type.EmptyTypes) != null)
                    {
                        return type;
                    }
                }
            }
            return null;
        }
    }
}
