// Stand-in for Visual Studio: tool window panes and their frame.
using System;
using System.Windows.Forms;
using Microsoft.VisualStudio.Shell.Interop;

namespace Microsoft.VisualStudio.Shell
{
    public class WindowPane : IDisposable
    {
        public WindowPane(IServiceProvider provider)
        {
        }

        /// <summary>The pane's user interface (a WPF element in Visual Studio).</summary>
        public virtual object Content { get; set; }

        public virtual void Dispose()
        {
        }
    }

    public class ToolWindowPane : WindowPane
    {
        public ToolWindowPane(IServiceProvider provider) : base(provider)
        {
        }

        public string Caption { get; set; }

        /// <summary>The IVsWindowFrame that holds the pane.</summary>
        public object Frame { get; set; }
    }

    /// <summary>The frame of a tool window: Show puts a WinForms content in a form; other content cannot show here.</summary>
    internal sealed partial class WindowFrame : IVsWindowFrame
    {
        private readonly ToolWindowPane _pane;
        private Form _form;

        internal WindowFrame(ToolWindowPane pane)
        {
            _pane = pane;
        }

        public int Show()
        {
            if (_pane.Content is Control control)
            {
                if (_form == null)
                {
                    _form = new Form { Text = _pane.Caption, Width = 900, Height = 600 };
                    control.Dock = DockStyle.Fill;
                    _form.Controls.Add(control);
                }
                _form.Show();
            }
            return VSConstants.S_OK;
        }
    }
}
