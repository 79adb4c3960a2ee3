' View model that lists every form and control with a designer, excluding WPF ones, and refreshes
' their localization. Run visits each listed item that is localizable and not ignored, prepares
' its files, opens its designer and switches the root component's Language property. Progress
' appears through each item's status text and InProgress flag.
Imports EnvDTE
Imports MultiLangCommon
Imports MultiLangProject

Public Class vmRefreshLocalizable
 Public ReadOnly Property Items As SortableBindingList(Of clsSetLocalizableItem)

 Private _MLProject As ProjectInfoEx

 Friend Sub New(MLProject As ProjectInfoEx)
  Me._MLProject = MLProject

  _Items = New SortableBindingList(Of clsSetLocalizableItem)
  For Each Foc In MLProject.FormsAndControls.WithDesigner
   If Not IsWPF(Foc.UiType) Then
    Items.Add(New clsSetLocalizableItem(Foc))
   End If
  Next

 End Sub

 Friend Sub Run()

  For Each item In Items
   If Not item.IsIgnored AndAlso item.IsLocalizable Then
    item.InProgress = True
    item.StatusText = ml_string(3677, "In progress")
    ' DoEvents lets the list repaint the new status before the blocking designer work starts.
    System.Windows.Forms.Application.DoEvents()

    Dim ItemToConvert = item.Foc.MainPit

    Dim FullName = ItemToConvert.FileNames(0)
    ' The custom-tool output is closed and all files are checked out before the designer is opened
    ' on the item.
    CloseCustomToolGeneratedFile(FullName)

    CheckOutAllProjectItemFiles(ItemToConvert)

    Using dwi As clsDesignerWindowInfo = GetDesignerWindowInfo(ItemToConvert, False)
     If dwi.HasDesigner Then
      Dim rc = dwi.IDH.RootComponent
      If TypeOf rc Is System.Windows.Forms.Form OrElse TypeOf rc Is System.Windows.Forms.UserControl Then
       With FastGetProps(rc)
        ' Setting the original culture first and then the invariant culture forces a culture
        ' switch, which leaves the root component on the invariant culture.
        .Item("Language").SetValue(rc, _MLProject.OriginalCultureInfo)
        .Item("Language").SetValue(rc, System.Globalization.CultureInfo.InvariantCulture)
       End With
      End If
     End If
    End Using

    item.StatusText = ""
    item.InProgress = False
    System.Windows.Forms.Application.DoEvents()
   End If
  Next

 End Sub

End Class
