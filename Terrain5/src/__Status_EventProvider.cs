/*
 * Bridges a COM object's connection-point events to .NET delegates for the Progress and
 * EscKeyPressed events. The constructor stores the object as a connection-point container. The
 * first add call lazily finds the connection point and creates the helper list. Each add call
 * advises a new sink helper, which keeps its own cookie, and records it in the list. Remove and
 * dispose unadvise those cookies and drop the connection point once no helpers remain, so a later
 * add starts over with Init.
 */
using System;
using System.Collections;
using System.Runtime.InteropServices;

namespace Terrain5
{
    internal sealed partial class __Status_EventProvider : __Status_Event, IDisposable
    {
        private System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        /// <summary>
        /// Holds one sink helper per subscription; it is null before the first add and after the
        /// last removal or disposal.
        /// </summary>
        private ArrayList m_aEventSinkHelpers;
        private System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        /// <summary>
        /// Requires the container set by the constructor; it looks up the connection point for the
        /// fixed interface GUID and starts an empty helper list.
        /// </summary>
        private void Init()
        {
            System.Guid _uuid = new Guid(new byte[] { 0x95, 0xa3, 0x13, 0xb4, 0x58, 0x33, 0x4f, 0x4b, 0x8f, 0xb1, 0x1e, 0xa2, 0x7a, 0xec, 0x6e, 0x59 });
            this.m_ConnectionPointContainer.FindConnectionPoint(ref _uuid, out this.m_ConnectionPoint);
            this.m_aEventSinkHelpers = new ArrayList();
        }

        public void add_Progress(__Status_ProgressEventHandler handler)
        {
            // All subscription state is guarded by locking on this instance, so add, remove and
            // release calls are serialized.
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                // Each call gets its own helper and cookie, so adding the same handler twice
                // creates two separate advisements.
                __Status_SinkHelper helper = new __Status_SinkHelper();

                // Advise fills the helper's cookie, which is later needed to unadvise exactly this
                // sink.
                this.m_ConnectionPoint.Advise(helper, out helper.m_dwCookie);
                helper.m_ProgressDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        public void remove_Progress(__Status_ProgressEventHandler handler)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __Status_SinkHelper helper = (__Status_SinkHelper)(this.m_aEventSinkHelpers[i]);
                        // Matches by delegate equality, and only the first matching helper is
                        // removed; helpers that carry only the other event's delegate are skipped.
                        if (helper.m_ProgressDelegate != null && helper.m_ProgressDelegate.Equals(handler))
                        {
                            // Breaking right after RemoveAt keeps the loop from using the now
                            // stale count and indexes.
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            // A count of 1 means the list held only this helper and is now empty,
                            // so the connection point is released. For example, with two
                            // subscribers the first removal leaves the point alive and the second
                            // releases it.
                            if (count == 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Follows the same lazy init and per-handler advise as add_Progress, but sets the
        /// EscKeyPressed delegate instead.
        /// </summary>
        public void add_EscKeyPressed(__Status_EscKeyPressedEventHandler handler)
        {
            lock (this)
            {
                if (this.m_ConnectionPoint == null)
                {
                    this.Init();
                }

                __Status_SinkHelper helper = new __Status_SinkHelper();

                this.m_ConnectionPoint.Advise(helper, out helper.m_dwCookie);
                helper.m_EscKeyPressedDelegate = handler;
                this.m_aEventSinkHelpers.Add(helper);
            }
        }

        public void remove_EscKeyPressed(__Status_EscKeyPressedEventHandler handler)
        {
            lock (this)
            {
                if (this.m_aEventSinkHelpers != null)
                {
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __Status_SinkHelper helper = (__Status_SinkHelper)(this.m_aEventSinkHelpers[i]);
                        if (helper.m_EscKeyPressedDelegate != null && helper.m_EscKeyPressedDelegate.Equals(handler))
                        {
                            this.m_aEventSinkHelpers.RemoveAt(i);
                            this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                            if (count == 1)
                            {
                                Marshal.ReleaseComObject(this.m_ConnectionPoint);
                                this.m_ConnectionPoint = null;
                                this.m_aEventSinkHelpers = null;
                            }
                            break;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// The cast throws InvalidCastException if the object does not implement
        /// IConnectionPointContainer.
        /// </summary>
        public __Status_EventProvider(object connectionPointContainer)
        {
            this.m_ConnectionPointContainer = (System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)connectionPointContainer;
        }
        public void Dispose()
        {
            // Unadvises every remaining helper before finalization is suppressed.
            this.ReleaseSinks();
            GC.SuppressFinalize(this);
        }

        private void ReleaseSinks()
        {
            lock (this)
            {
                if (this.m_ConnectionPoint != null)
                {
                    // When a connection point exists, the list was created with it in Init, so
                    // every recorded cookie is unadvised before the point is released.
                    int count = this.m_aEventSinkHelpers.Count;
                    for (int i = 0; i < count; i++)
                    {
                        __Status_SinkHelper helper = (__Status_SinkHelper)(this.m_aEventSinkHelpers[i]);
                        this.m_ConnectionPoint.Unadvise(helper.m_dwCookie);
                    }
                    Marshal.ReleaseComObject(this.m_ConnectionPoint);
                    this.m_ConnectionPoint = null;
                    this.m_aEventSinkHelpers = null;
                }
            }
        }
    }
}
