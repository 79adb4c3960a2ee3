// Stand-in for Visual Studio's Windows Forms designer: members the program does not call.
using System;
using System.ComponentModel;
using System.ComponentModel.Design;

namespace Microsoft.VisualStudio.StandIn
{
    internal sealed partial class DesignerHostImpl
    {
        /// <summary>
        /// Every member in this file throws NotImplementedException, whereas Visual Studio's
        /// designer host reports transactions, creates and destroys components, resolves types and
        /// keeps services.
        /// </summary>
        public bool InTransaction => throw new NotImplementedException();
        public string TransactionDescription => throw new NotImplementedException();
        public event EventHandler Activated { add => throw new NotImplementedException(); remove => throw new NotImplementedException(); }
        public event EventHandler Deactivated { add => throw new NotImplementedException(); remove => throw new NotImplementedException(); }
        public event DesignerTransactionCloseEventHandler TransactionClosed { add => throw new NotImplementedException(); remove => throw new NotImplementedException(); }
        public event DesignerTransactionCloseEventHandler TransactionClosing { add => throw new NotImplementedException(); remove => throw new NotImplementedException(); }
        public event EventHandler TransactionOpened { add => throw new NotImplementedException(); remove => throw new NotImplementedException(); }
        public event EventHandler TransactionOpening { add => throw new NotImplementedException(); remove => throw new NotImplementedException(); }
        public void Activate() => throw new NotImplementedException();
        public IComponent CreateComponent(Type componentClass) => throw new NotImplementedException();
        public IComponent CreateComponent(Type componentClass, string name) => throw new NotImplementedException();
        public DesignerTransaction CreateTransaction() => throw new NotImplementedException();
        public DesignerTransaction CreateTransaction(string description) => throw new NotImplementedException();
        public void DestroyComponent(IComponent component) => throw new NotImplementedException();
        public IDesigner GetDesigner(IComponent component) => throw new NotImplementedException();
        public Type GetType(string typeName) => throw new NotImplementedException();
        public void AddService(Type serviceType, object serviceInstance) => throw new NotImplementedException();
        public void AddService(Type serviceType, object serviceInstance, bool promote) => throw new NotImplementedException();
        public void AddService(Type serviceType, ServiceCreatorCallback callback) => throw new NotImplementedException();
        public void AddService(Type serviceType, ServiceCreatorCallback callback, bool promote) => throw new NotImplementedException();
        public void RemoveService(Type serviceType) => throw new NotImplementedException();
        public void RemoveService(Type serviceType, bool promote) => throw new NotImplementedException();
    }

    internal sealed partial class SelectionServiceImpl
    {
        /// <summary>
        /// Throws here, whereas Visual Studio's selection service gives the primary selection, the
        /// count and the selected components.
        /// </summary>
        public object PrimarySelection => throw new NotImplementedException();
        public int SelectionCount => throw new NotImplementedException();
        public event EventHandler SelectionChanged { add => throw new NotImplementedException(); remove => throw new NotImplementedException(); }
        public event EventHandler SelectionChanging { add => throw new NotImplementedException(); remove => throw new NotImplementedException(); }
        public System.Collections.ICollection GetSelectedComponents() => throw new NotImplementedException();
        public void SetSelectedComponents(System.Collections.ICollection components, SelectionTypes selectionType) => throw new NotImplementedException();
    }

    internal sealed partial class ComponentChangeServiceImpl
    {
        /// <summary>
        /// Adding a handler throws here, whereas Visual Studio's service raises these events when
        /// components are added, removed or renamed.
        /// </summary>
        public event ComponentEventHandler ComponentAdded { add => throw new NotImplementedException(); remove => throw new NotImplementedException(); }
        public event ComponentEventHandler ComponentAdding { add => throw new NotImplementedException(); remove => throw new NotImplementedException(); }
        public event ComponentEventHandler ComponentRemoved { add => throw new NotImplementedException(); remove => throw new NotImplementedException(); }
        public event ComponentEventHandler ComponentRemoving { add => throw new NotImplementedException(); remove => throw new NotImplementedException(); }
        public event ComponentRenameEventHandler ComponentRename { add => throw new NotImplementedException(); remove => throw new NotImplementedException(); }
    }
}
