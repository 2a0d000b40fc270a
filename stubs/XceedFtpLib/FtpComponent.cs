// Stand-in for the COM FTP component behind 002: its connection point container and the one
// connection point for the DXceedFtpEvents source interface, which advised sinks receive events on.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;

namespace XceedFtpLib
{
    /// <summary>
    /// A real FTP component fires its events while it works. This one does no FTP work and calls
    /// the advised sinks only when Raise is called.
    /// </summary>
    public sealed class FtpComponent : IConnectionPointContainer, IConnectionPoint
    {
        const int CONNECT_E_NOCONNECTION = unchecked((int)0x80040200);
        const int CONNECT_E_CANNOTCONNECT = unchecked((int)0x80040202);
        readonly SortedDictionary<int, DXceedFtpEvents> sinks = new SortedDictionary<int, DXceedFtpEvents>();
        int lastCookie;

        public int SinkCount => sinks.Count;

        // Calls the event on every sink advised when the event starts, in advise order.
        public void Raise(Action<DXceedFtpEvents> callEvent)
        {
            foreach (DXceedFtpEvents sink in sinks.Values.ToList())
                callEvent(sink);
        }

        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
        {
            if (riid != typeof(DXceedFtpEvents).GUID)
                throw new COMException("No connection point for " + riid, CONNECT_E_NOCONNECTION);
            ppCP = this;
        }

        public void Advise(object pUnkSink, out int pdwCookie)
        {
            DXceedFtpEvents sink = pUnkSink as DXceedFtpEvents;
            if (sink == null)
                throw new COMException("The sink does not implement the event interface.", CONNECT_E_CANNOTCONNECT);
            pdwCookie = ++lastCookie;
            sinks.Add(pdwCookie, sink);
        }

        public void Unadvise(int dwCookie)
        {
            if (!sinks.Remove(dwCookie))
                throw new COMException("No sink has cookie " + dwCookie, CONNECT_E_NOCONNECTION);
        }

        public void GetConnectionInterface(out Guid pIID) => pIID = typeof(DXceedFtpEvents).GUID;

        public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC) => ppCPC = this;

        public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum) => throw new NotSupportedException();

        public void EnumConnections(out IEnumConnections ppEnum) => throw new NotSupportedException();
    }
}
