/*
 * Connects .NET delegates to the COM events of a container object through a connection point. The
 * constructor only stores the container; the first add_ call of any event type runs Init, which
 * finds the connection point and starts the helper list. Each add_ method advises one new sink
 * helper that carries that event's delegate and its cookie. Each remove_ method unadvises the
 * first helper whose field for that event equals the handler, and it tears the connection point
 * down once the list would be empty. Dispose unadvises whatever remains, and every method that
 * touches the shared fields holds the Monitor lock on the provider instance.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Threading;
namespace XceedFtpLib
{
	/// <summary>
	/// Each subscribed handler gets its own sink helper, advised separately with its own cookie, so
	/// one connection point serves every event type. The connection point and the helper list are
	/// created together in Init and cleared together when the last handler is removed or on
	/// Dispose; a null connection point means nothing is subscribed.
	/// </summary>
	internal sealed class DXceedFtpEvents_EventProvider : DXceedFtpEvents_Event, IDisposable
	{
		/// <summary>
		/// Resolves the connection point for the event interface identified by the GUID below and
		/// starts an empty helper list. The add_ methods call it under the lock only while
		/// m_ConnectionPoint is null, so it runs again after the last handler is removed or after
		/// Dispose.
		/// </summary>
		private void Init()
		{
			IConnectionPoint cp = null;
			// The Guid(byte[]) constructor requires exactly 16 bytes and throws ArgumentException
			// for any other length, so this array must keep 16 entries.
			Guid tmp = new Guid(new byte[]
			{
				131,
				161,
				141,
				255,
				116,
				53,
				212,
				17,
				128,
				104,
				0,
				96,
				8,
				42,
				227,
				114
			});
			// FindConnectionPoint reports failure as an exception through interop. If the
			// container does not expose this interface, neither field below is assigned and the
			// add_ call that triggered Init fails.
			this.m_ConnectionPointContainer.FindConnectionPoint(ref tmp, out cp);
			this.m_ConnectionPoint = cp;
			// A new list is made on each Init; any earlier list was set to null by the last
			// remove_ or by Dispose.
			this.m_aEventSinkHelpers = new ArrayList();
		}

		/// <summary>
		/// Subscribes a Disconnected handler with its own sink helper, whose only delegate field
		/// set is the Disconnected one. Helpers are appended in subscription order.
		/// </summary>
		public void add_Disconnected(DXceedFtpEvents_DisconnectedEventHandler handler)
		{
			DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = null;
			int pdwCookie = 0;
			// The provider itself is the lock object, so add_, remove_ and Dispose calls on one
			// instance run one at a time.
			object obj = this;
			bool flag = false;
			try
			{
				// This overload sets flag only once the lock is held, so the finally block
				// releases only a lock that was actually taken.
				Monitor.Enter(obj, ref flag);
				// No connection point exists until the first subscription of any event type, or
				// after a full teardown.
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				dXceedFtpEvents_SinkHelper = new DXceedFtpEvents_SinkHelper();
				// Advise gives the helper to the COM source and returns the cookie that is later
				// needed to unadvise this one sink.
				this.m_ConnectionPoint.Advise(dXceedFtpEvents_SinkHelper, out pdwCookie);
				dXceedFtpEvents_SinkHelper.m_dwCookie = pdwCookie;
				dXceedFtpEvents_SinkHelper.m_DisconnectedDelegate = handler;
				// The helper joins the list only after Advise has succeeded, so if Advise throws,
				// no entry is left without a cookie.
				this.m_aEventSinkHelpers.Add(dXceedFtpEvents_SinkHelper);
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Unsubscribes one Disconnected handler by scanning the helpers in subscription order for
		/// the first match.
		/// </summary>
		public void remove_Disconnected(DXceedFtpEvents_DisconnectedEventHandler handler)
		{
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				// A null list means nothing is subscribed, either never initialized or already
				// torn down, so the call does nothing.
				if (this.m_aEventSinkHelpers != null)
				{
					// Count is read before RemoveAt, so it includes the helper that is about to be
					// removed.
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = (DXceedFtpEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						// Helpers for other events leave this field null, and the null test skips
						// them. Delegate Equals compares target and method, so a new delegate
						// wrapping the same method on the same object still matches.
						if (dXceedFtpEvents_SinkHelper.m_DisconnectedDelegate != null && dXceedFtpEvents_SinkHelper.m_DisconnectedDelegate.Equals(handler))
						{
							// Only the first match is removed. A handler added twice needs two
							// remove_ calls, and a handler that is not found leaves everything
							// unchanged.
							this.m_aEventSinkHelpers.RemoveAt(i);
							// Unadvising by the stored cookie stops the source from calling this
							// helper.
							this.m_ConnectionPoint.Unadvise(dXceedFtpEvents_SinkHelper.m_dwCookie);
							// count is the size before removal, so 1 means the list is now empty.
							// For example, with two helpers count is 2, one stays and the
							// connection point is kept; the next remove_ sees 1 and tears down.
							if (count <= 1)
							{
								// Releasing the connection point and nulling both fields restores
								// the unsubscribed state, so the next add_ runs Init again.
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
								break;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Same subscribe path as the other add_ methods, but the helper carries only the
		/// FileMatched delegate.
		/// </summary>
		public void add_FileMatched(DXceedFtpEvents_FileMatchedEventHandler handler)
		{
			DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = null;
			int pdwCookie = 0;
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				// Any earlier subscription, of this or another event, already created the
				// connection point, so Init is skipped.
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				dXceedFtpEvents_SinkHelper = new DXceedFtpEvents_SinkHelper();
				this.m_ConnectionPoint.Advise(dXceedFtpEvents_SinkHelper, out pdwCookie);
				dXceedFtpEvents_SinkHelper.m_dwCookie = pdwCookie;
				dXceedFtpEvents_SinkHelper.m_FileMatchedDelegate = handler;
				// The list is shared with every other event type, so it mixes FileMatched helpers
				// with helpers for other events.
				this.m_aEventSinkHelpers.Add(dXceedFtpEvents_SinkHelper);
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Removes the first helper whose FileMatched delegate equals the handler and leaves
		/// helpers of other events alone.
		/// </summary>
		public void remove_FileMatched(DXceedFtpEvents_FileMatchedEventHandler handler)
		{
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_aEventSinkHelpers != null)
				{
					// Snapshot of the size before removal; the loop stops at the first match, so
					// the shrinking list is never indexed past its end.
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = (DXceedFtpEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (dXceedFtpEvents_SinkHelper.m_FileMatchedDelegate != null && dXceedFtpEvents_SinkHelper.m_FileMatchedDelegate.Equals(handler))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(dXceedFtpEvents_SinkHelper.m_dwCookie);
							// Teardown happens when the last helper of any event type goes, not
							// the last FileMatched one. One remaining helper of another event
							// keeps the connection point alive.
							if (count <= 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
								break;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Registers a FileTransferStatus handler as its own advised sink. Adding it twice gives
		/// two helpers, and the source calls both.
		/// </summary>
		public void add_FileTransferStatus(DXceedFtpEvents_FileTransferStatusEventHandler handler)
		{
			DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = null;
			int pdwCookie = 0;
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				dXceedFtpEvents_SinkHelper = new DXceedFtpEvents_SinkHelper();
				// Each subscription costs one Advise call and one cookie on the shared connection
				// point.
				this.m_ConnectionPoint.Advise(dXceedFtpEvents_SinkHelper, out pdwCookie);
				dXceedFtpEvents_SinkHelper.m_dwCookie = pdwCookie;
				dXceedFtpEvents_SinkHelper.m_FileTransferStatusDelegate = handler;
				this.m_aEventSinkHelpers.Add(dXceedFtpEvents_SinkHelper);
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Unsubscribes one FileTransferStatus handler; it does nothing if the list is null or no
		/// helper matches.
		/// </summary>
		public void remove_FileTransferStatus(DXceedFtpEvents_FileTransferStatusEventHandler handler)
		{
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = (DXceedFtpEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						// The match is on the FileTransferStatus field only, so a helper for
						// another event with an equal delegate object is not touched.
						if (dXceedFtpEvents_SinkHelper.m_FileTransferStatusDelegate != null && dXceedFtpEvents_SinkHelper.m_FileTransferStatusDelegate.Equals(handler))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(dXceedFtpEvents_SinkHelper.m_dwCookie);
							// With count 1 the only helper has just been removed, so the
							// connection point is released and both fields are cleared together.
							if (count <= 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
								break;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Registers a ListingFolderItem handler; the add_ methods differ only in which delegate
		/// field of the new helper they set.
		/// </summary>
		public void add_ListingFolderItem(DXceedFtpEvents_ListingFolderItemEventHandler handler)
		{
			DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = null;
			int pdwCookie = 0;
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				dXceedFtpEvents_SinkHelper = new DXceedFtpEvents_SinkHelper();
				// The cookie is stored on the helper because only Unadvise needs it, and the list
				// holds the helper.
				this.m_ConnectionPoint.Advise(dXceedFtpEvents_SinkHelper, out pdwCookie);
				dXceedFtpEvents_SinkHelper.m_dwCookie = pdwCookie;
				dXceedFtpEvents_SinkHelper.m_ListingFolderItemDelegate = handler;
				this.m_aEventSinkHelpers.Add(dXceedFtpEvents_SinkHelper);
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Finds and unadvises the first helper whose ListingFolderItem delegate equals the
		/// handler.
		/// </summary>
		public void remove_ListingFolderItem(DXceedFtpEvents_ListingFolderItemEventHandler handler)
		{
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = (DXceedFtpEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (dXceedFtpEvents_SinkHelper.m_ListingFolderItemDelegate != null && dXceedFtpEvents_SinkHelper.m_ListingFolderItemDelegate.Equals(handler))
						{
							// The entry leaves the list before Unadvise, so if Unadvise throws,
							// the helper is already gone from the list.
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(dXceedFtpEvents_SinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
								break;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Registers a LoggingCommandLine handler through a new sink helper on the shared
		/// connection point.
		/// </summary>
		public void add_LoggingCommandLine(DXceedFtpEvents_LoggingCommandLineEventHandler handler)
		{
			DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = null;
			int pdwCookie = 0;
			object obj = this;
			bool flag = false;
			try
			{
				// Holding the lock across Init and Advise keeps two first subscriptions from each
				// creating a connection point.
				Monitor.Enter(obj, ref flag);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				dXceedFtpEvents_SinkHelper = new DXceedFtpEvents_SinkHelper();
				this.m_ConnectionPoint.Advise(dXceedFtpEvents_SinkHelper, out pdwCookie);
				dXceedFtpEvents_SinkHelper.m_dwCookie = pdwCookie;
				dXceedFtpEvents_SinkHelper.m_LoggingCommandLineDelegate = handler;
				this.m_aEventSinkHelpers.Add(dXceedFtpEvents_SinkHelper);
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Removes one LoggingCommandLine subscription and tears down the connection point if it
		/// was the last helper of any kind.
		/// </summary>
		public void remove_LoggingCommandLine(DXceedFtpEvents_LoggingCommandLineEventHandler handler)
		{
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = (DXceedFtpEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						// A null handler matches nothing, since the field is tested for null
						// before Equals, so removing null leaves the list unchanged.
						if (dXceedFtpEvents_SinkHelper.m_LoggingCommandLineDelegate != null && dXceedFtpEvents_SinkHelper.m_LoggingCommandLineDelegate.Equals(handler))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(dXceedFtpEvents_SinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
								break;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Registers a ParsingListLine handler; like the other add_ methods, it does not check
		/// whether the handler is already subscribed.
		/// </summary>
		public void add_ParsingListLine(DXceedFtpEvents_ParsingListLineEventHandler handler)
		{
			DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = null;
			int pdwCookie = 0;
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				dXceedFtpEvents_SinkHelper = new DXceedFtpEvents_SinkHelper();
				// Advise is called on the connection point chosen by Init, so all event types
				// share one connection point and differ only by helper.
				this.m_ConnectionPoint.Advise(dXceedFtpEvents_SinkHelper, out pdwCookie);
				dXceedFtpEvents_SinkHelper.m_dwCookie = pdwCookie;
				dXceedFtpEvents_SinkHelper.m_ParsingListLineDelegate = handler;
				this.m_aEventSinkHelpers.Add(dXceedFtpEvents_SinkHelper);
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Unsubscribes the first ParsingListLine helper whose delegate equals the handler.
		/// </summary>
		public void remove_ParsingListLine(DXceedFtpEvents_ParsingListLineEventHandler handler)
		{
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = (DXceedFtpEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (dXceedFtpEvents_SinkHelper.m_ParsingListLineDelegate != null && dXceedFtpEvents_SinkHelper.m_ParsingListLineDelegate.Equals(handler))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(dXceedFtpEvents_SinkHelper.m_dwCookie);
							// After the last helper goes, m_ConnectionPoint and
							// m_aEventSinkHelpers are null together, which is the state every add_
							// and remove_ method tests.
							if (count <= 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
								break;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Registers a ProcessCompleted handler by advising a new helper that holds only that
		/// delegate.
		/// </summary>
		public void add_ProcessCompleted(DXceedFtpEvents_ProcessCompletedEventHandler handler)
		{
			DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = null;
			int pdwCookie = 0;
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				dXceedFtpEvents_SinkHelper = new DXceedFtpEvents_SinkHelper();
				this.m_ConnectionPoint.Advise(dXceedFtpEvents_SinkHelper, out pdwCookie);
				dXceedFtpEvents_SinkHelper.m_dwCookie = pdwCookie;
				// The delegate is set after Advise and cookie assignment, while the lock is still
				// held.
				dXceedFtpEvents_SinkHelper.m_ProcessCompletedDelegate = handler;
				this.m_aEventSinkHelpers.Add(dXceedFtpEvents_SinkHelper);
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Removes one ProcessCompleted subscription, scanning helpers of all event types.
		/// </summary>
		public void remove_ProcessCompleted(DXceedFtpEvents_ProcessCompletedEventHandler handler)
		{
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = (DXceedFtpEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						// Equality is on the delegate value, so the caller must pass a delegate
						// equal to the one added.
						if (dXceedFtpEvents_SinkHelper.m_ProcessCompletedDelegate != null && dXceedFtpEvents_SinkHelper.m_ProcessCompletedDelegate.Equals(handler))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(dXceedFtpEvents_SinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
								break;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Registers a ReceivingFile handler with its own sink and cookie.
		/// </summary>
		public void add_ReceivingFile(DXceedFtpEvents_ReceivingFileEventHandler handler)
		{
			DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = null;
			int pdwCookie = 0;
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				dXceedFtpEvents_SinkHelper = new DXceedFtpEvents_SinkHelper();
				this.m_ConnectionPoint.Advise(dXceedFtpEvents_SinkHelper, out pdwCookie);
				dXceedFtpEvents_SinkHelper.m_dwCookie = pdwCookie;
				dXceedFtpEvents_SinkHelper.m_ReceivingFileDelegate = handler;
				// Appended at the end, so a later remove_ scan meets older subscriptions first.
				this.m_aEventSinkHelpers.Add(dXceedFtpEvents_SinkHelper);
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Removes the first helper holding a ReceivingFile delegate equal to the handler.
		/// </summary>
		public void remove_ReceivingFile(DXceedFtpEvents_ReceivingFileEventHandler handler)
		{
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = (DXceedFtpEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (dXceedFtpEvents_SinkHelper.m_ReceivingFileDelegate != null && dXceedFtpEvents_SinkHelper.m_ReceivingFileDelegate.Equals(handler))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(dXceedFtpEvents_SinkHelper.m_dwCookie);
							// A list of one at entry becomes empty here, so the COM reference is
							// dropped rather than kept for later adds.
							if (count <= 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
								break;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Registers a ReceivingMemoryFileData handler through a new helper on the shared
		/// connection point.
		/// </summary>
		public void add_ReceivingMemoryFileData(DXceedFtpEvents_ReceivingMemoryFileDataEventHandler handler)
		{
			DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = null;
			int pdwCookie = 0;
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				dXceedFtpEvents_SinkHelper = new DXceedFtpEvents_SinkHelper();
				this.m_ConnectionPoint.Advise(dXceedFtpEvents_SinkHelper, out pdwCookie);
				dXceedFtpEvents_SinkHelper.m_dwCookie = pdwCookie;
				dXceedFtpEvents_SinkHelper.m_ReceivingMemoryFileDataDelegate = handler;
				// One entry per add_ call, so the list length equals the number of active
				// subscriptions across all events.
				this.m_aEventSinkHelpers.Add(dXceedFtpEvents_SinkHelper);
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Unsubscribes one ReceivingMemoryFileData handler; it does nothing when nothing is
		/// subscribed.
		/// </summary>
		public void remove_ReceivingMemoryFileData(DXceedFtpEvents_ReceivingMemoryFileDataEventHandler handler)
		{
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = (DXceedFtpEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (dXceedFtpEvents_SinkHelper.m_ReceivingMemoryFileDataDelegate != null && dXceedFtpEvents_SinkHelper.m_ReceivingMemoryFileDataDelegate.Equals(handler))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(dXceedFtpEvents_SinkHelper.m_dwCookie);
							// Teardown mirrors Dispose, releasing the connection point and
							// dropping the list so Init starts fresh next time.
							if (count <= 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
								break;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Registers a ReplacingFile handler; the helper's other delegate fields stay null, so the
		/// remove_ scans for other events skip it.
		/// </summary>
		public void add_ReplacingFile(DXceedFtpEvents_ReplacingFileEventHandler handler)
		{
			DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = null;
			int pdwCookie = 0;
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				dXceedFtpEvents_SinkHelper = new DXceedFtpEvents_SinkHelper();
				// If Advise fails, the exception propagates after the finally block releases the
				// lock.
				this.m_ConnectionPoint.Advise(dXceedFtpEvents_SinkHelper, out pdwCookie);
				dXceedFtpEvents_SinkHelper.m_dwCookie = pdwCookie;
				dXceedFtpEvents_SinkHelper.m_ReplacingFileDelegate = handler;
				this.m_aEventSinkHelpers.Add(dXceedFtpEvents_SinkHelper);
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Removes the first ReplacingFile helper matching the handler.
		/// </summary>
		public void remove_ReplacingFile(DXceedFtpEvents_ReplacingFileEventHandler handler)
		{
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = (DXceedFtpEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (dXceedFtpEvents_SinkHelper.m_ReplacingFileDelegate != null && dXceedFtpEvents_SinkHelper.m_ReplacingFileDelegate.Equals(handler))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							// The stored cookie identifies exactly this advise, leaving other
							// helpers with the same handler still connected.
							this.m_ConnectionPoint.Unadvise(dXceedFtpEvents_SinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
								break;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Registers a ScanningFolder handler as a separately advised sink.
		/// </summary>
		public void add_ScanningFolder(DXceedFtpEvents_ScanningFolderEventHandler handler)
		{
			DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = null;
			int pdwCookie = 0;
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				// The null check on m_ConnectionPoint, not on the list, decides whether Init runs.
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				dXceedFtpEvents_SinkHelper = new DXceedFtpEvents_SinkHelper();
				this.m_ConnectionPoint.Advise(dXceedFtpEvents_SinkHelper, out pdwCookie);
				dXceedFtpEvents_SinkHelper.m_dwCookie = pdwCookie;
				dXceedFtpEvents_SinkHelper.m_ScanningFolderDelegate = handler;
				this.m_aEventSinkHelpers.Add(dXceedFtpEvents_SinkHelper);
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Unsubscribes one ScanningFolder handler.
		/// </summary>
		public void remove_ScanningFolder(DXceedFtpEvents_ScanningFolderEventHandler handler)
		{
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = (DXceedFtpEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (dXceedFtpEvents_SinkHelper.m_ScanningFolderDelegate != null && dXceedFtpEvents_SinkHelper.m_ScanningFolderDelegate.Equals(handler))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(dXceedFtpEvents_SinkHelper.m_dwCookie);
							// Uses the size taken before RemoveAt; checking Count after removal
							// would need 0 instead of 1.
							if (count <= 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
								break;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Registers a SendingFile handler with its own sink helper and cookie.
		/// </summary>
		public void add_SendingFile(DXceedFtpEvents_SendingFileEventHandler handler)
		{
			DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = null;
			int pdwCookie = 0;
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				dXceedFtpEvents_SinkHelper = new DXceedFtpEvents_SinkHelper();
				this.m_ConnectionPoint.Advise(dXceedFtpEvents_SinkHelper, out pdwCookie);
				dXceedFtpEvents_SinkHelper.m_dwCookie = pdwCookie;
				// Only this delegate field is set; the helper is dedicated to SendingFile for its
				// lifetime.
				dXceedFtpEvents_SinkHelper.m_SendingFileDelegate = handler;
				this.m_aEventSinkHelpers.Add(dXceedFtpEvents_SinkHelper);
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Removes the first SendingFile helper whose delegate equals the handler.
		/// </summary>
		public void remove_SendingFile(DXceedFtpEvents_SendingFileEventHandler handler)
		{
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = (DXceedFtpEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (dXceedFtpEvents_SinkHelper.m_SendingFileDelegate != null && dXceedFtpEvents_SinkHelper.m_SendingFileDelegate.Equals(handler))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(dXceedFtpEvents_SinkHelper.m_dwCookie);
							// Releasing on the last removal means a later add_ goes back to the
							// container for a new connection point.
							if (count <= 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
								break;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Registers a SkippingFile handler; like every add_ method, it lazily initializes on first
		/// use.
		/// </summary>
		public void add_SkippingFile(DXceedFtpEvents_SkippingFileEventHandler handler)
		{
			DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = null;
			int pdwCookie = 0;
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				dXceedFtpEvents_SinkHelper = new DXceedFtpEvents_SinkHelper();
				this.m_ConnectionPoint.Advise(dXceedFtpEvents_SinkHelper, out pdwCookie);
				dXceedFtpEvents_SinkHelper.m_dwCookie = pdwCookie;
				dXceedFtpEvents_SinkHelper.m_SkippingFileDelegate = handler;
				this.m_aEventSinkHelpers.Add(dXceedFtpEvents_SinkHelper);
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Unsubscribes one SkippingFile handler and tears down if no helpers of any event are
		/// left.
		/// </summary>
		public void remove_SkippingFile(DXceedFtpEvents_SkippingFileEventHandler handler)
		{
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = (DXceedFtpEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						// The loop ends at the first match, so later duplicates of the same
						// handler stay subscribed.
						if (dXceedFtpEvents_SinkHelper.m_SkippingFileDelegate != null && dXceedFtpEvents_SinkHelper.m_SkippingFileDelegate.Equals(handler))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(dXceedFtpEvents_SinkHelper.m_dwCookie);
							if (count <= 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
								break;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Registers an AccountRequired handler through a new advised helper.
		/// </summary>
		public void add_AccountRequired(DXceedFtpEvents_AccountRequiredEventHandler handler)
		{
			DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = null;
			int pdwCookie = 0;
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				dXceedFtpEvents_SinkHelper = new DXceedFtpEvents_SinkHelper();
				this.m_ConnectionPoint.Advise(dXceedFtpEvents_SinkHelper, out pdwCookie);
				dXceedFtpEvents_SinkHelper.m_dwCookie = pdwCookie;
				dXceedFtpEvents_SinkHelper.m_AccountRequiredDelegate = handler;
				this.m_aEventSinkHelpers.Add(dXceedFtpEvents_SinkHelper);
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Removes the first AccountRequired helper whose delegate equals the handler.
		/// </summary>
		public void remove_AccountRequired(DXceedFtpEvents_AccountRequiredEventHandler handler)
		{
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = (DXceedFtpEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (dXceedFtpEvents_SinkHelper.m_AccountRequiredDelegate != null && dXceedFtpEvents_SinkHelper.m_AccountRequiredDelegate.Equals(handler))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(dXceedFtpEvents_SinkHelper.m_dwCookie);
							// When count is 1, the list held only this helper, so both fields are
							// cleared and the connection point is released.
							if (count <= 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
								break;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Registers a PasswordRequired handler through a new advised helper on the shared
		/// connection point.
		/// </summary>
		public void add_PasswordRequired(DXceedFtpEvents_PasswordRequiredEventHandler handler)
		{
			DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = null;
			int pdwCookie = 0;
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_ConnectionPoint == null)
				{
					this.Init();
				}
				dXceedFtpEvents_SinkHelper = new DXceedFtpEvents_SinkHelper();
				this.m_ConnectionPoint.Advise(dXceedFtpEvents_SinkHelper, out pdwCookie);
				dXceedFtpEvents_SinkHelper.m_dwCookie = pdwCookie;
				dXceedFtpEvents_SinkHelper.m_PasswordRequiredDelegate = handler;
				this.m_aEventSinkHelpers.Add(dXceedFtpEvents_SinkHelper);
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Unsubscribes one PasswordRequired handler; it does nothing if nothing matches or nothing
		/// is subscribed.
		/// </summary>
		public void remove_PasswordRequired(DXceedFtpEvents_PasswordRequiredEventHandler handler)
		{
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				if (this.m_aEventSinkHelpers != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						DXceedFtpEvents_SinkHelper dXceedFtpEvents_SinkHelper = (DXceedFtpEvents_SinkHelper)this.m_aEventSinkHelpers[i];
						if (dXceedFtpEvents_SinkHelper.m_PasswordRequiredDelegate != null && dXceedFtpEvents_SinkHelper.m_PasswordRequiredDelegate.Equals(handler))
						{
							this.m_aEventSinkHelpers.RemoveAt(i);
							this.m_ConnectionPoint.Unadvise(dXceedFtpEvents_SinkHelper.m_dwCookie);
							// Same last-helper teardown as every other remove_ method.
							if (count <= 1)
							{
								Marshal.ReleaseComObject(this.m_ConnectionPoint);
								this.m_ConnectionPoint = null;
								this.m_aEventSinkHelpers = null;
								break;
							}
							break;
						}
					}
				}
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
		}

		/// <summary>
		/// Set once by the constructor and never cleared; Init queries it again each time a
		/// subscribe cycle starts.
		/// </summary>
		private IConnectionPointContainer m_ConnectionPointContainer;

		/// <summary>
		/// Holds one helper per active subscription across all event types. It is null exactly when
		/// m_ConnectionPoint is null.
		/// </summary>
		private ArrayList m_aEventSinkHelpers;

		/// <summary>
		/// Its null state is the flag the add_ methods test to decide whether Init must run.
		/// </summary>
		private IConnectionPoint m_ConnectionPoint;

		/// <summary>
		/// The cast throws InvalidCastException if the container does not implement
		/// IConnectionPointContainer. No COM call happens until the first subscription.
		/// </summary>
		public DXceedFtpEvents_EventProvider(object container)
		{
			this.m_ConnectionPointContainer = (IConnectionPointContainer)container;
		}

		/// <summary>
		/// Unadvises every sink still subscribed and releases the connection point, as the last
		/// remove does, then suppresses finalization.
		/// </summary>
		public void Dispose()
		{
			object obj = this;
			bool flag = false;
			try
			{
				Monitor.Enter(obj, ref flag);
				// The list is non-null whenever the connection point is, so reading Count is safe.
				// A second Dispose finds null and skips this block.
				if (this.m_ConnectionPoint != null)
				{
					int count = this.m_aEventSinkHelpers.Count;
					for (int i = 0; i < count; i++)
					{
						// Each remaining sink is unadvised by its cookie. The list itself is not
						// emptied entry by entry but dropped as a whole below.
						this.m_ConnectionPoint.Unadvise(((DXceedFtpEvents_SinkHelper)this.m_aEventSinkHelpers[i]).m_dwCookie);
					}
					// Same release as the last remove_, leaving the provider ready for Init if a
					// handler is added after Dispose.
					Marshal.ReleaseComObject(this.m_ConnectionPoint);
					this.m_ConnectionPoint = null;
					this.m_aEventSinkHelpers = null;
				}
			}
			finally
			{
				if (flag)
				{
					Monitor.Exit(obj);
				}
			}
			// Runs outside the lock on every call, even when nothing was ever subscribed.
			GC.SuppressFinalize(this);
		}
	}
}
