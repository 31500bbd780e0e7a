// Stand-in for AxFILESYSTEMLib.AxPageManager, the Windows Forms wrapper that AxImp generates from
// the native page-manager ActiveX control. Mono has no COM and its AxHost cannot host a control,
// so this is a plain invisible Control over the managed PageManagerComponent stand-in.
namespace AxFILESYSTEMLib
{
    using System.ComponentModel;
    using System.Windows.Forms;

    public delegate void _DPageManagerEvents_RequestPasswordEventHandler(object sender, _DPageManagerEvents_RequestPasswordEvent e);

    public class _DPageManagerEvents_RequestPasswordEvent
    {
        public int requestCount;
        public string password;
        public bool cancel;

        public _DPageManagerEvents_RequestPasswordEvent(int requestCount, string password, bool cancel)
        {
            this.requestCount = requestCount;
            this.password = password;
            this.cancel = cancel;
        }
    }

    public class AxPageManager : Control, ISupportInitialize
    {
        private readonly PageManagerComponent ocx = new PageManagerComponent();

        public event _DPageManagerEvents_RequestPasswordEventHandler RequestPassword;

        public AxPageManager()
        {
            // The control has no user interface of its own.
            this.Visible = false;
            ((FILESYSTEMLib._DPageManagerEvents_Event)this.ocx).RequestPassword += this.OnRequestPassword;
        }

        /// <summary>The ActiveX control's saved state; the stand-in has none and ignores it.</summary>
        public AxHost.State OcxState { get; set; }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
        }

        public object OpenFile(string sFileName, bool bPassword, string sReadPassword)
        {
            return this.ocx.OpenFile(sFileName, bPassword, sReadPassword);
        }

        private void OnRequestPassword(int requestCount, ref string password, ref bool cancel)
        {
            var e = new _DPageManagerEvents_RequestPasswordEvent(requestCount, password, cancel);
            this.RequestPassword?.Invoke(this, e);
            password = e.password;
            cancel = e.cancel;
        }
    }
}
