/*
 * Stand-in for the event side of a COM server, which this machine does not have (no COM): a
 * connection point container with one connection point per event interface asked for. Sinks are
 * advised and unadvised as a COM server does, and Raise calls the named method of the event
 * interface on every sink advised.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.InteropServices.ComTypes;

namespace ComEventSource
{
	public class ConnectionPointSource : IConnectionPointContainer
	{
		private readonly Dictionary<Guid, ConnectionPoint> mPoints = new Dictionary<Guid, ConnectionPoint>();

		public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
		{
			ConnectionPoint point;
			if (!mPoints.TryGetValue(riid, out point))
			{
				point = new ConnectionPoint(this, riid);
				mPoints[riid] = point;
			}
			ppCP = point;
		}

		public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum)
		{
			throw new NotImplementedException();
		}

		/// <summary>The sinks advised on all connection points.</summary>
		public int SinkCount => mPoints.Values.Sum(p => p.Sinks.Count);

		/// <summary>Calls the event method on every advised sink; ref arguments come back in args.</summary>
		public void Raise(string eventName, params object[] args)
		{
			foreach (ConnectionPoint point in mPoints.Values)
			{
				foreach (object sink in point.Sinks.Values.ToList())
				{
					Type source = sink.GetType().GetInterfaces().First(i => i.GUID == point.Iid);
					source.GetMethod(eventName).Invoke(sink, args);
				}
			}
		}

		private class ConnectionPoint : IConnectionPoint
		{
			private readonly ConnectionPointSource mContainer;
			private int mLastCookie;

			public ConnectionPoint(ConnectionPointSource container, Guid iid)
			{
				mContainer = container;
				Iid = iid;
			}

			public Guid Iid { get; }

			public Dictionary<int, object> Sinks { get; } = new Dictionary<int, object>();

			public void GetConnectionInterface(out Guid pIID)
			{
				pIID = Iid;
			}

			public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC)
			{
				ppCPC = mContainer;
			}

			public void Advise(object pUnkSink, out int pdwCookie)
			{
				if (!pUnkSink.GetType().GetInterfaces().Any(i => i.GUID == Iid))
				{
					// CONNECT_E_CANNOTCONNECT: the sink does not implement the event interface
					throw new System.Runtime.InteropServices.COMException("The sink does not implement the event interface.", unchecked((int)0x80040202));
				}
				pdwCookie = ++mLastCookie;
				Sinks[pdwCookie] = pUnkSink;
			}

			public void Unadvise(int dwCookie)
			{
				if (!Sinks.Remove(dwCookie))
				{
					// CONNECT_E_NOCONNECTION
					throw new System.Runtime.InteropServices.COMException("No connection for this cookie.", unchecked((int)0x80040200));
				}
			}

			public void EnumConnections(out IEnumConnections ppEnum)
			{
				throw new NotImplementedException();
			}
		}
	}
}
