/*
 * Checks that BridgeCQRS.Send finds the handler for a request type and returns its answer (21
 * doubled to 42), and that CanHandle is true for Twice, which has a handler, and false for
 * Unhandled, which has none.
 */
using System.Threading;
using System.Threading.Tasks;
using PartCompare;
using PartCompare.Application;
using Xunit;

public class BridgeCQRSTests
{
    public class Twice : IRequest<int> { public int Value; }

    public class TwiceHandler : IRequestHandler<Twice, int>
    {
        public Task<int> Handle(Twice request, CancellationToken cancellationToken) => Task.FromResult(request.Value * 2);
    }

    public class Unhandled : IRequest<string> { }

    [Fact]
    public async Task SendsToTheHandlerAndCanHandleAnswersForAnUnknownRequest()
    {
        Assert.Equal(42, await BridgeCQRS.Send(new Twice { Value = 21 }));
        Assert.True(BridgeCQRS.CanHandle(new Twice()));
        Assert.False(BridgeCQRS.CanHandle(new Unhandled()));
    }
}
