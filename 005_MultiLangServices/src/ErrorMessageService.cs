using System;

namespace MultiLangServices
{
    public class ErrorMessageService
    {
      /// <summary>
      /// The dialog is modal, so ShowDialog returns only after the window closes. DataContext is
      /// set before it opens so the bindings can resolve.
      /// </summary>
      public static void ShowErrorDialog(Exception ex, string AdditionalInfo)
      {
        MultiLangServices.ExceptionViewModel viewModel = new MultiLangServices.ExceptionViewModel(ex, AdditionalInfo);
            MultiLangServices.ExceptionView dialog = new MultiLangServices.ExceptionView()
            {
                DataContext = viewModel
            };
            dialog.ShowDialog();
      }
    }
}
