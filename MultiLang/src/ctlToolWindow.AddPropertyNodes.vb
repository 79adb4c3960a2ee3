' Walks every property of one object through TypeDescriptor and adds a grid row under ParentNode
' for each localizable, browsable string or string-array element. It then descends into content
' collections and nested reference-typed property values by calling itself, and records that
' object in AlreadyHandledObjects so no object is scanned twice. Each row gets a full name,
' resource name, compiler expression, original text and string id, all built by appending to the
' dotted prefixes the caller passes in. The row is enabled or marked disabled depending on whether
' an original text is recorded for it in the project database. When Info.ScanResourceNames is set,
' the stored original text is compared with the live value, and a differing live value is saved as
' the resource name.
Imports System.ComponentModel
Imports Microsoft.VisualBasic
Imports MultiLangCommon
Imports MultiLangProject

Partial Public Class ctlToolWindow
    Inherits UserControl
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' ControlNameDot, ShortNameDot and CompilerNameDot each end in a dot and are extended per
    ''' property, so recursion builds paths such as "Form1.grid.Columns.". SortKeyPrefix is
    ''' prepended to every sort key, so all rows from one top-level scan group together.
    ''' </summary>
    Private Async Function AddPropertyNodesAsync(AlreadyHandledObjects As List(Of Object), ControlNameDot As String, ControlTypeName As String,
                                        ParentNode As clsLanguageGridRow, Ctrl As Object, foc As clsFormOrControl,
                                        ShortNameDot As String, SortKeyPrefix As Char, CompilerNameDot As String,
                                        Info As typeControlsScanInfo) As Task

        ' Die Erweiterung des gescannten Objektes
        Dim MLProject As ProjectInfoEx = foc.MLProject
        ' -1 means "no string id yet". These Ref holders let the awaited database helpers return
        ' several values, since Async methods cannot take ByRef parameters. They are shared by
        ' every property handled in this call, and nothing here resets them between iterations.
        Dim oControlResID As New Ref(Of Integer)(-1)
        Dim oIsHidden As New Ref(Of Boolean)(False)
        Dim oInProjectDB As New Ref(Of Boolean)(False)
        Dim OrigTextAlreadySet As New Ref(Of Boolean)(False)
        Dim InternalName As String = foc.InternalName

        Log("AddPropertyNodes() for " & ControlNameDot)

        ' This is awaited once per scanned object, recursive calls included, before any property
        ' is read.
        Await modGlobal.WaitABit()

        ' Reference equality is used, so distinct objects whose Equals calls them equal are still
        ' scanned. This check stops endless recursion when a property returns its owner or an
        ' object already visited elsewhere in the tree.
        If AlreadyHandledObjects.Contains(Ctrl, MultiLangBase.ReferenceEqualityComparer.Default) Then
            Log("Already handled!")
            Return
        End If
        AlreadyHandledObjects.Add(Ctrl)

        ' Each descriptor falls into one of three paths: string or string array, content
        ' collection, or nested object. Value types, System.Type and attributes fall through
        ' without a row.
        For Each pdc As PropertyDescriptor In TypeDescriptor.GetProperties(Ctrl)
            Dim PropTyp As Type = pdc.PropertyType
            Dim PropName As String = pdc.Name
            Dim PropDisplayName As String = pdc.DisplayName
            Dim FullName As String = ControlNameDot & PropDisplayName
            Dim ShortName As String = ShortNameDot & PropName
            Dim PropCompilerName As String = CompilerNameDot & PropName
            Dim SortKey As String
            Dim CurrentText As String

            Dim IsExtendedProperty As Boolean = False
            Dim DesignerName As String = Nothing
            ' This guard skips the property before PropTyp is used by the type tests below.
            If PropTyp Is Nothing Then
                Log("PropertyType of {0} is null reference", FullName)
                Continue For
            End If
            If PropTyp Is GetType(String) OrElse PropTyp Is GetType(String()) Then
                If Not pdc.IsLocalizable Then Continue For
                If Not pdc.IsBrowsable Then Continue For
                If PropTyp Is GetType(String) Then

                    Log(PropDisplayName)
                    Dim ReadError As Boolean
                    ' In resource-name mode the id and the text come from the translation store,
                    ' not from the control. The live value then serves only to detect a renamed
                    ' resource.
                    If Info.ScanResourceNames Then
                        ' This overload writes the id into oControlResID and returns propid, the
                        ' key used to store the resource name.
                        Dim propid = Await modDbUtil.GetStringIDForPropertyAsync(MLProject, InternalName, FullName, OrigTextAlreadySet, oIsHidden, oInProjectDB, oControlResID)
                        CurrentText = modDbUtil.GetLangTextForCtrl(MLProject.TranslationStore, oControlResID.Value, MLProject.OriginalIetfTag)
                        Dim propVal As String = CType(pdc.GetValue(Ctrl), String)
                        ' Only a non-empty live value that differs from the stored original text
                        ' is treated as a resource name. For example, stored text "OK" with live
                        ' value "btnOk.Text" makes ShortName "btnOk.Text" and saves it.
                        If propVal IsNot Nothing AndAlso propVal.Length > 0 Then
                            If propVal <> CurrentText Then
                                ShortName = propVal
                                Await MLProject.ProjectInfo.SetResourceNameAsync(propid, ShortName)
                            End If
                        End If
                        ReadError = False
                    Else
                        Try
                            ' A loaded resource set takes priority over the control's live value.
                            ' Any exception while reading gives the localized "Error" text and
                            ' ReadError, which disables the row further down.
                            If Info.ResSet IsNot Nothing Then
                                CurrentText = modGlobal.GetStringFromResourceSet(Info.ResSet, ShortName)
                            Else
                                CurrentText = CType(pdc.GetValue(Ctrl), String)
                            End If
                            ReadError = False
                        Catch ex As Exception
                            CurrentText = ml_string(247, "Error")
                            ReadError = True
                        End Try
                        ' This overload returns the id directly; the flags are still filled
                        ' through the Ref holders.
                        oControlResID.Value = Await modDbUtil.GetStringIDForPropertyAsync(MLProject, InternalName, FullName, OrigTextAlreadySet, oIsHidden, oInProjectDB)
                    End If
                    ' A property with no database id and no text has nothing to translate, so no
                    ' row is created for it.
                    If oControlResID.Value = -1 Then
                        If String.IsNullOrEmpty(CurrentText) Then
                            Continue For
                        End If
                    End If

                    Dim nChild As New clsControlsNode(enumNodeType.ntSimpleProperty, foc.MLProject, FullName, InternalName, foc.MainFile)
                    ParentNode.Nodes.Add(nChild)
                    ' The "A" after the prefix sorts simple properties ahead of array rows that
                    ' share the same prefix, because those array keys start with the property name
                    ' instead.
                    nChild.SortKey = SortKeyPrefix & "A" & FullName
                    nChild.IsHidden = oIsHidden.Value
                    nChild.FullName = FullName
                    nChild.SimpleName = PropDisplayName
                    nChild.ArrayIndexOrCount = -1
                    nChild.ResourceName = ShortName
                    nChild.CompilerName = PropCompilerName
                    nChild.ProgID = ControlTypeName

                    ' An extender-provided property belongs to another component, such as a
                    ' provider placing a property on every control. Its compiler name becomes a
                    ' setter call on that provider. For example, provider site "toolTip1",
                    ' PropName "ToolTip" and ShortNameDot "button1." give
                    ' "toolTip1.SetToolTip(button1,?)".
                    For Each attr As Attribute In pdc.Attributes
                        If attr.GetType Is GetType(ExtenderProvidedPropertyAttribute) Then
                            DesignerName = CType(CObj(CType(attr, ExtenderProvidedPropertyAttribute).Provider).Site, ISite).Name
                            IsExtendedProperty = True
                            Dim Zielname As String = ShortNameDot.Substring(0, ShortNameDot.Length - 1)
                            nChild.CompilerName = DesignerName & ".Set" & PropName & "(" & Zielname & ",?)"
                            Exit For
                        End If
                    Next

                    nChild.OriginalText = CurrentText
                    ' After a read error the row keeps no StringId from this pass and is always
                    ' marked disabled.
                    If ReadError Then
                        OrigTextAlreadySet.Value = False
                    Else
                        ' An id is fetched or created only when the property is not yet in the
                        ' project database, an original language exists and the text is not empty.
                        If Not oInProjectDB.Value AndAlso ProjectInfoExtensions.OriginalLanguageDefined(MLProject) Then
                            If Not String.IsNullOrEmpty(CurrentText) Then
                                ' This creates or fetches the id for the original text, and
                                ' MarkDirtyLanguages then flags the languages that need to be
                                ' written again.
                                oControlResID.Value = Await modDbUtil.GetOrCreateStringIdForPropertyAsync(MLProject, InternalName, FullName, ShortName, CurrentText)
                                modDbUtil.MarkDirtyLanguages(MLProject, foc, oControlResID.Value)
                                ' For control types whose name begins with either of the two
                                ' checked prefixes (case-insensitive), the form is flagged so its
                                ' resource names are scanned again later.
                                If ControlTypeName.StartsWith("Infragistics.", True, Nothing) OrElse ControlTypeName.StartsWith("Telerik.", True, Nothing) Then
                                    foc.RescanResourceNames = True
                                End If
                                OrigTextAlreadySet.Value = True
                            End If
                        End If
                        nChild.StringId = oControlResID.Value
                    End If

                    ' A row with a recorded original text is editable. Otherwise it gets the
                    ' Disabled variant of its node type, separately for extender and plain
                    ' properties.
                    If IsExtendedProperty Then
                        If OrigTextAlreadySet.Value Then
                            nChild.NodeType = enumNodeType.ntExtendedProperty
                        Else
                            nChild.NodeType = enumNodeType.ntExtendedPropertyDisabled
                        End If
                    Else
                        If OrigTextAlreadySet.Value Then
                            nChild.NodeType = enumNodeType.ntSimpleProperty
                        Else
                            nChild.NodeType = enumNodeType.ntSimplePropertyDisabled
                        End If
                    End If

                Else
                    If PropTyp IsNot GetType(String()) Then
                        Continue For
                    End If

                    Try
                        ' Es ist ein String Array!

                        ' Werte der ArrayElemente hinzufügen, oder Resourcen analysieren
                        Dim ArrLength As Integer
                        ' A null or empty array produces no rows. Each element gets its own row
                        ' named PropName plus the index inside Info's bracket characters.
                        Dim StrArray() As String = CType(pdc.GetValue(Ctrl), String())
                        If StrArray Is Nothing OrElse StrArray.Length <= 0 Then Continue For
                        ArrLength = StrArray.Length
                        For nElem = 0 To ArrLength - 1
                            Dim PropArray As String = PropName & Info.LeftBracket & nElem & Info.RightBracket

                            FullName = ControlNameDot & PropArray
                            ShortName = ShortNameDot & PropArray
                            PropCompilerName = CompilerNameDot & PropArray
                            ' This follows the same resource-name logic as for single strings, but
                            ' per element. In the other mode the element's own value is the text,
                            ' and no resource set is consulted.
                            If Info.ScanResourceNames Then
                                Dim propid = Await modDbUtil.GetStringIDForPropertyAsync(MLProject, InternalName, FullName, OrigTextAlreadySet, oIsHidden, oInProjectDB, oControlResID)
                                CurrentText = modDbUtil.GetLangTextForCtrl(MLProject.TranslationStore, oControlResID.Value, MLProject.OriginalIetfTag)
                                Dim strValue = StrArray(nElem)
                                If strValue IsNot Nothing AndAlso strValue.Length > 0 Then
                                    If strValue <> CurrentText Then
                                        ShortName = strValue
                                        Await MLProject.ProjectInfo.SetResourceNameAsync(propid, ShortName)
                                    End If
                                End If
                            Else
                                CurrentText = StrArray(nElem)
                                oControlResID.Value = Await modDbUtil.GetStringIDForPropertyAsync(MLProject, InternalName, FullName, OrigTextAlreadySet, oIsHidden, oInProjectDB)
                            End If


                            Dim nChild As New clsControlsNode(enumNodeType.ntStringArrayElement, foc.MLProject, FullName, InternalName, foc.MainFile)
                            ParentNode.Nodes.Add(nChild)

                            ' The zero-padded index keeps numeric order in string sorting.
                            ' Items(0009) sorts before Items(0010), while unpadded 9 would sort
                            ' after 10.
                            SortKey = String.Format("{0}({1:0000})", PropName, nElem) ' Numerisch korrekt sortierende Version
                            nChild.SortKey = SortKeyPrefix & SortKey
                            nChild.IsHidden = oIsHidden.Value
                            nChild.FullName = FullName
                            nChild.SimpleName = PropName
                            nChild.ArrayIndexOrCount = nElem
                            nChild.ResourceName = ShortName
                            nChild.CompilerName = PropCompilerName
                            nChild.ProgID = ControlTypeName
                            nChild.OriginalText = CurrentText
                            ' Unlike single strings, an empty element still gets a row. An id is
                            ' created only when the element is not yet in the database, an
                            ' original language exists and the text is non-empty.
                            If Not oInProjectDB.Value AndAlso ProjectInfoExtensions.OriginalLanguageDefined(MLProject) AndAlso
                                (Not String.IsNullOrEmpty(CurrentText)) Then
                                oControlResID.Value = Await modDbUtil.GetOrCreateStringIdForPropertyAsync(MLProject, InternalName, FullName, ShortName, CurrentText)
                                modDbUtil.MarkDirtyLanguages(MLProject, foc, oControlResID.Value)
                                OrigTextAlreadySet.Value = True
                            End If
                            nChild.StringId = oControlResID.Value
                            If OrigTextAlreadySet.Value Then
                                nChild.NodeType = enumNodeType.ntStringArrayElement
                            Else
                                nChild.NodeType = enumNodeType.ntStringArrayElementDisabled
                            End If

                        Next
                    Catch ex As Exception

                        Log(String.Format("Error reading string array in AddPropertyNodes(): {0}", FullName))
                    End Try
                End If
                Continue For
            End If

            Dim IsContentCollection As Boolean = False
            ' IsCollection is computed from the declared type and decides, after the checks below,
            ' whether the value is walked element by element or recursed into as a single object.
            Dim IsCollection As Boolean = GetType(System.Collections.ICollection).IsAssignableFrom(PropTyp)
            ' Design-time-only properties are never treated as content. Otherwise, a browsable
            ' property serialized as Content qualifies, and the vendor-specific branches widen
            ' this rule according to the property type's full name.
            If Not pdc.DesignTimeOnly Then
                If pdc.SerializationVisibility = DesignerSerializationVisibility.Content AndAlso pdc.IsBrowsable Then
                    IsContentCollection = True
                ElseIf PropTyp.FullName.StartsWith("Telerik.", True, Nothing) Then
                    ' z.B. Telerik.WinControls
                    If pdc.IsBrowsable Then
                        If IsCollection Then
                            IsContentCollection = True
                        End If
                    End If
                ElseIf RegExInfragistics.IsMatch(PropTyp.FullName) Then
                    ' Infragistics
                    If pdc.SerializationVisibility = DesignerSerializationVisibility.Content AndAlso RegExInfragisticsCol.IsMatch(PropTyp.FullName) Then
                        IsContentCollection = True
                    Else
                        If pdc.IsBrowsable AndAlso (IsCollection OrElse RegExInfragisticsCol.IsMatch(PropTyp.FullName)) Then
                            IsContentCollection = True
                        ElseIf pdc.IsBrowsable Then
                            ' A browsable property qualifies when the first attribute with the
                            ' vendor's localized-category type reports category "Data". The
                            ' Category read is late-bound.
                            For Each attr As Attribute In pdc.Attributes
                                If attr.GetType().FullName = "Infragistics.Shared.LocalizedCategoryAttribute" Then
                                    If CObj(attr).Category = "Data" Then
                                        IsContentCollection = True
                                    End If
                                    Exit For
                                End If
                            Next
                            For Each attr As Attribute In pdc.Attributes
                                If attr.GetType Is GetType(ExtenderProvidedPropertyAttribute) Then
                                    DesignerName = CType(CObj(CType(attr, ExtenderProvidedPropertyAttribute).Provider).Site, ISite).Name
                                    IsExtendedProperty = True
                                    IsContentCollection = True
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                ElseIf RegExKliksoftForms.IsMatch(PropTyp.FullName) Then
                    ' Kliksoft
                    If pdc.SerializationVisibility = DesignerSerializationVisibility.Visible Then
                        IsContentCollection = True
                    End If
                End If
            End If
            If Not IsContentCollection Then
                Continue For
            End If

            If IsCollection Then

                ' Collections only in case - these are items!
                Dim CollPropValue As System.Collections.ICollection = CType(pdc.GetValue(Ctrl), System.Collections.ICollection)
                If CollPropValue Is Nothing Then
                    Continue For
                End If
                ' Sonst übersetzbaren Wert aus Resourcendatei holen
                ' als Designnamen den des Listenfeldes angeben

                Dim coll(CollPropValue.Count) As Object
                Try
                    CollPropValue.CopyTo(coll, 0)
                    For nElem = 0 To CollPropValue.Count - 1
                        Dim PropArray As String = PropName & Info.LeftBracket & nElem & Info.RightBracket
                        Dim ControlStringArrayElemName As String = FullName & Info.LeftBracket & nElem & Info.RightBracket

                        Dim oElem As Object = coll(nElem)
                        If oElem Is Nothing Then
                            Log("{0} is a null reference", ControlStringArrayElemName)
                            Continue For
                        End If
                        Dim oElemType As Type = oElem.GetType
                        If oElemType Is Nothing Then
                            Log("Type of {0} is a null reference", ControlStringArrayElemName)
                            Continue For
                        End If
                        ' Value types, abstract types and attributes are skipped. Only strings and
                        ' reference objects produce rows or recursion.
                        If oElemType.IsValueType OrElse oElemType.IsAbstract OrElse GetType(Attribute).IsAssignableFrom(oElemType) Then
                            Continue For
                        End If
                        If oElemType Is GetType(String) Then
                            ' Resource names for string elements drop the brackets, and element 0
                            ' has no number. In "list1.", Items gives "list1.Items" for element 0
                            ' and "list1.Items2" for element 2.
                            If nElem = 0 Then
                                ShortName = ShortNameDot & PropName
                            Else
                                ShortName = ShortNameDot & PropName & nElem
                            End If
                            PropCompilerName = CompilerNameDot & PropArray
                            If Info.ResSet IsNot Nothing Then
                                CurrentText = modGlobal.GetStringFromResourceSet(Info.ResSet, ShortName)
                            Else
                                CurrentText = CType(oElem, String)
                            End If
                            ' The database key is the bracketed element name, for example
                            ' "Form1.list1.Items(2)" when the brackets are "(" and ")". The
                            ' resource set is looked up by ShortName instead.
                            oControlResID.Value = Await modDbUtil.GetStringIDForPropertyAsync(MLProject, InternalName, ControlStringArrayElemName, OrigTextAlreadySet, oIsHidden, oInProjectDB)
                            If oControlResID.Value = -1 Then
                                If String.IsNullOrEmpty(CurrentText) Then
                                    Continue For
                                End If
                            End If
                            Dim nChild As New clsControlsNode(enumNodeType.ntStringArrayElement, foc.MLProject, ControlStringArrayElemName, InternalName, foc.MainFile)
                            ParentNode.Nodes.Add(nChild)
                            nChild.SortKey = SortKeyPrefix & "A" & ControlStringArrayElemName
                            nChild.IsHidden = oIsHidden.Value
                            nChild.FullName = ControlStringArrayElemName
                            nChild.SimpleName = PropName
                            nChild.ArrayIndexOrCount = nElem
                            nChild.ResourceName = ShortName
                            nChild.CompilerName = PropCompilerName
                            nChild.ProgID = ControlTypeName
                            nChild.OriginalText = CurrentText
                            If Not oInProjectDB.Value AndAlso ProjectInfoExtensions.OriginalLanguageDefined(MLProject) AndAlso Not String.IsNullOrEmpty(CurrentText) Then
                                oControlResID.Value = Await modDbUtil.GetOrCreateStringIdForPropertyAsync(MLProject, InternalName, ControlStringArrayElemName, ShortName, CurrentText)
                                modDbUtil.MarkDirtyLanguages(MLProject, foc, oControlResID.Value)
                                OrigTextAlreadySet.Value = True
                            End If
                            nChild.StringId = oControlResID.Value
                            If OrigTextAlreadySet.Value Then
                                nChild.NodeType = enumNodeType.ntStringArrayElement
                            Else
                                nChild.NodeType = enumNodeType.ntStringArrayElementDisabled
                            End If
                        Else
                            Dim oElemTypeFullName As String = oElemType.FullName
                            Try

                                ' Subentites?
                                ' Den Ausdruck dafür finden - könnte man aber über Interfaces ISupportInitialize abkürzen!
                                Dim pdcKey As PropertyDescriptor = TypeDescriptor.GetProperties(oElem).Find("key", True)
                                If pdcKey IsNot Nothing AndAlso pdcKey.PropertyType() Is GetType(String) Then
                                    Dim KeyValue As String
                                    KeyValue = CType(pdcKey.GetValue(oElem), String)
                                    Dim NewElem As Object = CObj(CollPropValue).Item(KeyValue)
                                    If NewElem Is oElem Then
                                        PropArray = PropName & Info.LeftBracket & Chr(34) & KeyValue & Chr(34) & Info.RightBracket
                                        ControlStringArrayElemName = FullName & Info.LeftBracket & Chr(34) & KeyValue & Chr(34) & Info.RightBracket
                                    End If
                                End If
                            Catch

                            End Try

                            Dim CollElemIsProperty As Boolean = False
                            Dim DesignerElemName As String = Nothing
                            Dim ShortNameString As String = Nothing
                            ' A component with no site is skipped. A sited component is addressed
                            ' by its designer name alone, which replaces every name path. Other
                            ' objects keep the indexed path under this property.
                            Dim CollElemComp As IComponent = TryCast(oElem, IComponent)
                            If CollElemComp IsNot Nothing Then
                                If CollElemComp.Site Is Nothing Then
                                    CollElemIsProperty = True
                                Else
                                    DesignerElemName = CollElemComp.Site.Name
                                    ShortNameString = DesignerElemName
                                    PropCompilerName = DesignerElemName
                                    ControlStringArrayElemName = DesignerElemName
                                    PropArray = DesignerElemName
                                End If
                            Else
                                DesignerElemName = PropArray
                                ShortNameString = ShortNameDot & PropArray
                                PropCompilerName = CompilerNameDot & PropArray
                            End If

                            If CollElemIsProperty Then
                                Continue For
                            Else

                                ' For element types under the checked prefix, the compiler
                                ' expression is wrapped in a cast to the runtime type. The
                                ' project's language is the default, and the main file's extension
                                ' overrides it, e.g. ".cs" gives "((T)expr)" and ".vb" gives
                                ' "CType(expr,T)".
                                If oElemTypeFullName.StartsWith("Infragistics", True, Nothing) Then

                                    Dim vbl As enumProgrammingLanguage = CType(foc.MLProject, MultiLangDteUtil.ProjectInfoBase).ProgrammingLanguage
                                    Select Case foc.MainFile.DotExtension
                                        Case ".vb"
                                            vbl = enumProgrammingLanguage.clVisualBasic
                                        Case ".cs"
                                            vbl = enumProgrammingLanguage.clCSharp
                                        Case ".cpp", ".c", ".hpp", ".h"
                                            vbl = enumProgrammingLanguage.clCpp
                                    End Select
                                    Select Case vbl
                                        Case enumProgrammingLanguage.clVisualBasic
                                            PropCompilerName = "CType(" & PropCompilerName & "," & oElemTypeFullName & ")"
                                        Case enumProgrammingLanguage.clCSharp
                                            PropCompilerName = "((" & oElemTypeFullName & ")" & PropCompilerName & ")"
                                        Case enumProgrammingLanguage.clCpp
                                            PropCompilerName = "((" & oElemTypeFullName & ")" & PropCompilerName & ")"
                                    End Select
                                End If

                                Try
                                    ' The recursive call adds the element's properties under the
                                    ' same ParentNode, so nested rows are flat siblings
                                    ' distinguished by their dotted names.
                                    Await AddPropertyNodesAsync(AlreadyHandledObjects, ControlStringArrayElemName & ".", oElemTypeFullName, ParentNode, oElem, foc,
                                    ShortNameString & ".", SortKeyPrefix, PropCompilerName & ".", Info)
                                Catch ex As Exception
                                    Log(String.Format("Error reading collection in AddPropertyNodes(): {0}", FullName))
                                End Try
                            End If
                        End If
                    Next
                Catch ex As Exception
                    ' One failure anywhere in the copy or the loop stops the remaining elements of
                    ' this collection.
                    Log(String.Format("Error reading collection: {0}", FullName))
                End Try

                Continue For
            End If

            ' Test ob es Properties sind, die sich selbst als Wert enthalten!
            If Not (PropTyp.IsValueType OrElse PropTyp Is GetType(System.Type) OrElse GetType(Attribute).IsAssignableFrom(PropTyp)) Then
                Dim PropVal As Object

                Try
                    ' A getter that throws is treated like a null value and skipped.
                    PropVal = pdc.GetValue(Ctrl)
                Catch ex As Exception
                    PropVal = Nothing
                End Try

                If PropVal Is Nothing Then
                    Log("{0} is a null reference", FullName)
                    Continue For
                End If
                ' The runtime type, not the declared one, becomes the ControlTypeName (ProgID) of
                ' the nested rows.
                Dim PropValTyp As Type = PropVal.GetType
                If PropValTyp Is Nothing Then
                    Log("Type of {0} is a null reference", FullName)
                    Continue For
                End If
                Dim PropValTypName As String = PropValTyp.FullName

                If IsExtendedProperty Then
                    Dim Zielname As String = ShortNameDot.Substring(0, ShortNameDot.Length - 1)
                    PropCompilerName = DesignerName & ".Get" & PropName & "(" & Zielname & ")"
                End If
                ' sonst wird es als Property-Block mit allen Properties
                Try
                    ' Exceptions from the nested scan are logged and do not stop the remaining
                    ' properties of this object.
                    Await AddPropertyNodesAsync(AlreadyHandledObjects, FullName & ".", PropValTypName, ParentNode, PropVal, foc,
                        ShortName & ".", SortKeyPrefix, PropCompilerName & ".", Info)
                Catch ex As Exception
                    Log(String.Format("Error reading child objects in AddPropertyNodes(): {0}", FullName))
                End Try
            End If
        Next
    End Function

End Class
