// Stand-in for the native page-manager component behind the ActiveX control: it opens the
// stand-in documents (KesDocument) and raises RequestPassword to the sinks advised on its
// connection point, as the component does for its _DPageManagerEvents source interface.
namespace AxFILESYSTEMLib
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Reflection;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using FILESYSTEMLib;

    public class PageManagerComponent : IConnectionPointContainer, IConnectionPoint, _DPageManagerEvents_Event
    {
        private readonly Dictionary<int, _DPageManagerEvents> sinks = new Dictionary<int, _DPageManagerEvents>();
        private int nextCookie = 1;
        private _DPageManagerEvents_Event eventProvider;

        /// <summary>
        /// Returns the opened document, or null when the file is missing, read-only, not a
        /// document, or its password was not given.
        /// </summary>
        public object OpenFile(string sFileName, bool bPassword, string sReadPassword)
        {
            KesDocument document = KesDocument.Open(sFileName);
            if (document == null || document.Password == null || (bPassword && sReadPassword == document.Password))
            {
                return document;
            }
            for (int requestCount = 1; this.sinks.Count > 0; requestCount++)
            {
                string password = string.Empty;
                bool cancel = false;
                foreach (_DPageManagerEvents sink in new List<_DPageManagerEvents>(this.sinks.Values))
                {
                    sink.RequestPassword(requestCount, ref password, ref cancel);
                }
                if (cancel)
                {
                    break;
                }
                if (password == document.Password)
                {
                    return document;
                }
            }
            document.Close();
            return null;
        }

        // For a COM object the runtime reads ComEventInterface and builds the event provider it
        // names over the object; a managed stand-in has to do the same itself.
        event FILESYSTEMLib._DPageManagerEvents_RequestPasswordEventHandler _DPageManagerEvents_Event.RequestPassword
        {
            add { this.EventProvider.RequestPassword += value; }
            remove { this.EventProvider.RequestPassword -= value; }
        }

        private _DPageManagerEvents_Event EventProvider
        {
            get
            {
                if (this.eventProvider == null)
                {
                    var attribute = (ComEventInterfaceAttribute)typeof(_DPageManagerEvents_Event).GetCustomAttributes(typeof(ComEventInterfaceAttribute), false)[0];
                    this.eventProvider = (_DPageManagerEvents_Event)Activator.CreateInstance(attribute.EventProvider, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic, null, new object[] { this }, null);
                }
                return this.eventProvider;
            }
        }

        public void FindConnectionPoint(ref Guid riid, out IConnectionPoint ppCP)
        {
            if (riid != typeof(_DPageManagerEvents).GUID)
            {
                throw new COMException("No connection point for that interface.", unchecked((int)0x80040200));
            }
            ppCP = this;
        }

        public void Advise(object pUnkSink, out int pdwCookie)
        {
            pdwCookie = this.nextCookie++;
            this.sinks.Add(pdwCookie, (_DPageManagerEvents)pUnkSink);
        }

        public void Unadvise(int dwCookie)
        {
            this.sinks.Remove(dwCookie);
        }

        public void EnumConnectionPoints(out IEnumConnectionPoints ppEnum)
        {
            throw new NotSupportedException();
        }

        public void GetConnectionInterface(out Guid pIID)
        {
            pIID = typeof(_DPageManagerEvents).GUID;
        }

        public void GetConnectionPointContainer(out IConnectionPointContainer ppCPC)
        {
            ppCPC = this;
        }

        public void EnumConnections(out IEnumConnections ppEnum)
        {
            throw new NotSupportedException();
        }
    }
}
