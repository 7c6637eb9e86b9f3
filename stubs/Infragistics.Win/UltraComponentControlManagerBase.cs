// Plain stand-in for part of the Infragistics.Win library, which can't be had: the base of the
// components that manage controls of a form (the toolbars manager): a component that is initialized
// between BeginInit and EndInit, tells its listeners of its property changes, and finds the form and
// container of the control it works in. Written from the callers' use.

using System.ComponentModel;
using System.ComponentModel.Design;
using System.Windows.Forms;
using Infragistics.Shared;

namespace Infragistics.Win
{
    public abstract class UltraComponentControlManagerBase : Component
    {
        private bool initialized;

        // True once EndInit has run.
        protected bool Initialized
        {
            get { return this.initialized; }
        }

        // The control the component works in; its form and container are the component's.
        protected abstract Control ContainingControl { get; }

        protected virtual void OnBeginInit()
        {
            this.initialized = false;
        }

        protected virtual void OnEndInit()
        {
            this.initialized = true;
        }

        protected void NotifyPropChange(object propId, PropChangeInfo trigger)
        {
        }

        protected void NotifyPropChange(object propId)
        {
            this.NotifyPropChange(propId, null);
        }

        public bool IsDesignMode
        {
            get { return this.DesignMode; }
        }

        protected IDesignerHost DesignerHost
        {
            get { return (IDesignerHost)this.GetService(typeof(IDesignerHost)); }
        }

        public Form FindForm()
        {
            Control control = this.ContainingControl;
            return control != null ? control as Form ?? control.FindForm() : null;
        }

        // The nearest container control of the control the component works in (a form or a user control).
        public ContainerControl FindContainer()
        {
            for (Control control = this.ContainingControl; control != null; control = control.Parent)
            {
                ContainerControl container = control as ContainerControl;
                if (container != null)
                    return container;
            }
            return null;
        }
    }
}
