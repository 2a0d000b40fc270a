/*
 * Drives the event provider against a component that counts its advised sinks and can raise events
 * on them. The tests check which handlers run, when sinks are advised and unadvised, and what
 * removal and Dispose throw. xUnit creates a new instance for each test, so every test starts with
 * a fresh component, a fresh provider and zeroed counters.
 */
using System;
using XceedFtpLib;
using Xunit;

public class EventProviderTests
{
    readonly FtpComponent component = new FtpComponent();
    readonly DXceedFtpEvents_EventProvider events;
    int firstCalls, secondCalls;

    public EventProviderTests()
    {
        events = new DXceedFtpEvents_EventProvider(component);
    }

    void First() => firstCalls++;
    void Second() => secondCalls++;
    void RaiseDisconnected() => component.Raise(sink => sink.Disconnected());

    [Fact]
    public void HandlersReceiveEventsUntilRemoved()
    {
        events.add_Disconnected(First);
        events.add_Disconnected(Second);
        RaiseDisconnected();
        events.remove_Disconnected(First);
        RaiseDisconnected();
        Assert.Equal(1, firstCalls);
        Assert.Equal(2, secondCalls);

        // The last remove unadvises, then ReleaseComObject refuses the managed connection point.
        Assert.Throws<ArgumentException>(() => events.remove_Disconnected(Second));
        Assert.Equal(0, component.SinkCount);
    }

    [Fact]
    public void FirstAddConnectsAndOtherEventsPassItBy()
    {
        Assert.Equal(0, component.SinkCount);
        events.add_Disconnected(First);
        Assert.Equal(1, component.SinkCount);
        component.Raise(sink => sink.FileMatched());
        Assert.Equal(0, firstCalls);
    }

    [Fact]
    public void HandlerAddedTwiceIsCalledTwice()
    {
        events.add_Disconnected(First);
        // Adding the same handler twice makes two subscriptions, so one raise counts 2. One remove
        // drops only one of them, so the next raise brings the total to 3.
        events.add_Disconnected(First);
        RaiseDisconnected();
        Assert.Equal(2, firstCalls);
        events.remove_Disconnected(First);
        RaiseDisconnected();
        Assert.Equal(3, firstCalls);
    }

    [Fact]
    public void RemovingHandlerNeverAddedChangesNothing()
    {
        // Removing a handler that was never added, or removing it from an event it was not added
        // to, neither throws nor touches Second's subscription, which stays the only advised sink.
        events.remove_Disconnected(First);
        events.add_Disconnected(Second);
        events.remove_Disconnected(First);
        events.remove_FileMatched(Second);
        RaiseDisconnected();
        Assert.Equal(1, component.SinkCount);
        Assert.Equal(1, secondCalls);
    }

    [Fact]
    public void DisposeUnadvisesHandlersStillSubscribed()
    {
        events.add_Disconnected(First);
        events.add_Disconnected(Second);
        // The sinks are unadvised first; ReleaseComObject then refuses the managed connection point.
        Assert.Throws<ArgumentException>(() => events.Dispose());
        RaiseDisconnected();
        Assert.Equal(0, component.SinkCount);
        // Neither handler runs after Dispose, even though Dispose threw, because the sinks were
        // unadvised before the exception.
        Assert.Equal(0, firstCalls + secondCalls);
    }
}
