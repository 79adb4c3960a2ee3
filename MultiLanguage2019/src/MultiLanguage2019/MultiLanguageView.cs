/*
 * A tool window pane that hosts the Multi-Language WPF control and passes itself to that control.
 */
using Microsoft.VisualStudio.Shell;
using MultiLanguage2019.Properties;
using MultiLangServices;
using System;
using System.Runtime.InteropServices;

namespace MultiLanguage2019
{
    [Guid("486f2a74-1a11-424a-8c4a-eb68dabce390")]
    public class MultiLanguageView : ToolWindowPane
    {
        public MultiLanguageView() : base(null)
        {
            // A failure here is reported in a dialog that is not awaited, so the pane is still
            // created, possibly without content.
            try
            {
                Caption = Resources.Multi_Language;
                Content = new MultiLanguageViewControl(this);
            }
            catch(Exception ex)
            {
                _ = ErrorMessageService.ShowErrorDialogAsync(ex, "Exception in constructor of MultiLanguageView, the Multi-Language tool window");
            }
        }
    }
}
