// Stand-in for ActiveX hosting (System.Windows.Forms.AxHost), which Mono refuses off Windows
// (even Visible = False throws). Compiled into AxAlveRel.dll as AxAlveRel.AxHost: a type of the
// enclosing namespace comes before a `using`, so `AxSPKQJ3 : AxHost` binds to it. EndInit creates
// the control stand-in (AlveRel.SELNERA), then calls AttachInterfaces and CreateSink, as the real
// host does; Dispose calls DetachSink.
namespace AxAlveRel
{
    using System;
    using System.ComponentModel;
    using System.Runtime.InteropServices.ComTypes;
    using System.Windows.Forms;

    public class AxHost : Control, ISupportInitialize
    {
        private readonly Guid clsid;
        private object ocx;

        protected AxHost(string clsid)
        {
            this.clsid = new Guid(clsid);
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
        public System.Windows.Forms.AxHost.State OcxState { get; set; }

        public object GetOcx()
        {
            return this.ocx;
        }

        public void BeginInit()
        {
        }

        public void EndInit()
        {
            if (this.ocx != null)
            {
                return;
            }
            this.ocx = new AlveRel.SELNERA();
            this.AttachInterfaces();
            this.CreateSink();
        }

        protected virtual void AttachInterfaces()
        {
        }

        protected virtual void CreateSink()
        {
        }

        protected virtual void DetachSink()
        {
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && this.ocx != null)
            {
                this.DetachSink();
                this.ocx = null;
            }
            base.Dispose(disposing);
        }

        [AttributeUsage(AttributeTargets.Class, Inherited = false)]
        public sealed class ClsidAttribute : Attribute
        {
            public ClsidAttribute(string clsid)
            {
                this.Value = clsid;
            }

            public string Value { get; }
        }

        public enum ActiveXInvokeKind
        {
            MethodInvoke,
            PropertyGet,
            PropertySet
        }

        public class InvalidActiveXStateException : Exception
        {
            public InvalidActiveXStateException(string name, ActiveXInvokeKind kind)
                : base("The ActiveX control is not created: " + kind + " of " + name)
            {
            }
        }

        /// <summary>Advises a sink on the source's connection point for an event interface.</summary>
        public class ConnectionPointCookie
        {
            private IConnectionPoint point;
            private readonly int cookie;

            public ConnectionPointCookie(object source, object sink, Type eventInterface)
            {
                Guid iid = eventInterface.GUID;
                ((IConnectionPointContainer)source).FindConnectionPoint(ref iid, out this.point);
                this.point.Advise(sink, out this.cookie);
            }

            public void Disconnect()
            {
                if (this.point != null)
                {
                    this.point.Unadvise(this.cookie);
                    this.point = null;
                }
            }
        }
    }
}
