/*
 * Subscribes two handlers to the component's Disconnected event through the event provider, raises
 * it, removes one and raises again, then removes the last handler, printing any exception and the
 * number of sinks still advised.
 */
using System;
using XceedFtpLib;

static class Program
{
    static void Main()
    {
        var component = new FtpComponent();
        var events = new DXceedFtpEvents_EventProvider(component);
        DXceedFtpEvents_DisconnectedEventHandler first = () => Console.WriteLine("  first handler: Disconnected");
        DXceedFtpEvents_DisconnectedEventHandler second = () => Console.WriteLine("  second handler: Disconnected");

        events.add_Disconnected(first);
        events.add_Disconnected(second);
        Console.WriteLine("Raise with two handlers:");
        component.Raise(sink => sink.Disconnected());

        events.remove_Disconnected(first);
        Console.WriteLine("Raise after removing the first:");
        component.Raise(sink => sink.Disconnected());

        // The tests expect this last removal to throw ArgumentException after its sink has already
        // been unadvised, so the catch branch runs and the count printed next is 0.
        try
        {
            events.remove_Disconnected(second);
            Console.WriteLine("Last handler removed.");
        }
        catch (Exception e)
        {
            Console.WriteLine("Removing the last handler threw " + e.GetType() + ": " + e.Message);
        }
        Console.WriteLine("Sinks still advised: " + component.SinkCount);
    }
}
