' Defines a saved search: an ordered list of entries joined by And or Or, plus a return type that
' must be one of the StereoTypeStrings and defaults to TRIAL. Reading or saving the XML rebuilds
' MySchemeVariables, and every EclipseItem built by the search sizes its result slots from that
' list. Search finds the deepest level any entry refers to. RecursiveSearch then walks the
' folders, evaluates SearchItem at that level, and sends matches of the return type to the Browser
' dialog. A count-only pass only increments AsmSearchItemTotal, and it checks the same cancel
' flag.
Imports GlobalUtilities
Imports System.Xml.Linq
Imports System.IO
Imports FastDirectorySearch

Friend Class SearchScheme
        Inherits Schemes.EditableItemBaseClass
        Friend MyReturnType As String = "TRIAL"
        Friend MySearchSchemeEntries As New List(Of SearchSchemeEntry)
        ''' <summary>
        ''' Variable names gathered from all entries. The list is shared by reference with every
        ''' EclipseItem the search creates, so their result slots line up.
        ''' </summary>
        Friend MySchemeVariables As New List(Of String)

        Public Sub New(ByVal name As String)
            MyBase.New(name)
            Dim XMLns As XNamespace = ""
            Dim XMLname As XName = XMLns.GetName("SearchScheme")
            XMLRoot = New XElement(XMLname)
            XMLRoot.Add("")
        End Sub

        ''' <summary>
        ''' Returns a new, empty scheme under the given name. No entries are copied.
        ''' </summary>
        Public Overrides Function Clone(ByVal n As String) As Object
            Return New SearchScheme(n)
        End Function

        Public Overrides Function GetExtension() As String
            Return ".SearchScheme"
        End Function

        Protected Overrides Function GetFolderName() As String
            Return "SearchSchemes"
        End Function

        Protected Overrides Function GetSchemeList() As Schemes.SchemeList
            Return Globals.AsmSearchSchemes
        End Function

        Public Overrides Sub Initialize()

        End Sub

        Protected Overrides Sub ReadXMLFile()
            MySearchSchemeEntries.Clear()
            ' A missing or unrecognized ReturnType attribute becomes TRIAL.
            MyReturnType = Utils.GetString(XMLRoot.@ReturnType, "TRIAL")
            If Array.IndexOf(Globals.StereoTypeStrings, MyReturnType) < 0 Then
                MyReturnType = "TRIAL"
            End If
            Dim xTemp As XElement
            ' Each child element becomes one entry in document order, and SearchItem depends on
            ' that order.
            For Each xTemp In XMLRoot.Elements
                MySearchSchemeEntries.Add(SearchSchemeEntry.CreateSchemeEntryFromXML(xTemp))
            Next
            ' Rebuilt after loading so the variable list matches the entries just read. Each entry
            ' appends its own variables.
            MySchemeVariables.Clear()
            For Each se As SearchSchemeEntry In MySearchSchemeEntries
                se.GetVariableList(MySchemeVariables)
            Next
        End Sub

        Protected Overrides Sub SaveXMLFile()
            ' Replaces the whole root, writing ReturnType first and then each entry in list order.
            XMLRoot = <SearchScheme ReturnType=<%= MyReturnType %>></SearchScheme>
            For Each entry As SearchSchemeEntry In MySearchSchemeEntries
                XMLRoot.Add(entry.SaveXML())
            Next
            MySchemeVariables.Clear()
            For Each se As SearchSchemeEntry In MySearchSchemeEntries
                se.GetVariableList(MySchemeVariables)
            Next
        End Sub
        ''' <summary>
        ''' Combines the entries strictly left to right with no precedence. A, Or B, And C gives (A
        ''' Or B) And C. A scheme with no entries matches every item. sessionItems carries the
        ''' sibling items of a folder's file pass, or Nothing for an item found at the target level.
        ''' </summary>
        Friend Function SearchItem(ByRef item As EclipseItem, ByRef sessionItems() As EclipseItem) As Boolean
            AsmSearchedItemCount += 1
            Dim bResult As Boolean = True
            If MySearchSchemeEntries.Count > 0 Then
                bResult = MySearchSchemeEntries.Item(0).Search(item, sessionItems)
                Dim i As Integer
                For i = 1 To MySearchSchemeEntries.Count - 1
                    If MySearchSchemeEntries.Item(i).MyLogicalOperatorIsAnd Then
                        ' VB And does not short-circuit, so this entry's Search runs even when
                        ' bResult is already False.
                        bResult = bResult And MySearchSchemeEntries.Item(i).Search(item, sessionItems)
                        ' A False result ends the loop when no Or entry follows, since later And
                        ' entries cannot make it True. An Or entry is always evaluated, even when
                        ' the result is already True.
                        If Not bResult AndAlso MySearchSchemeEntries.FindIndex(i + 1, Function(e) Not e.MyLogicalOperatorIsAnd) < 0 Then
                            Exit For
                        End If
                    Else
                        ' Or likewise runs the entry's Search even when bResult is already True.
                        bResult = bResult Or MySearchSchemeEntries.Item(i).Search(item, sessionItems)
                    End If
                Next i
            End If
            Return bResult
        End Function
        ''' <summary>
        ''' Each entry and its chained MyNextSchemeEntry are mapped to positions in SearchOrder, and
        ''' the highest position wins. Because highestLevel starts at 0, a type missing from
        ''' SearchOrder (-1) never changes it. If the return type comes later in SearchOrder than
        ''' that level, or is not in SearchOrder at all, the search descends to the return type
        ''' instead.
        ''' </summary>
        Friend Sub Search(ByVal folder As String, ByRef result As List(Of String), ByVal bCountOnly As Boolean, ByRef hostDlg As Browser, ByRef parentItem As EclipseItem)
            Dim highestLevel As Integer = 0
            For Each entry As SearchSchemeEntry In MySearchSchemeEntries
                Dim v As SearchSchemeEntry = entry
                Do Until v Is Nothing
                    Dim level As Integer = Array.IndexOf(SearchOrder, v.MyXERef.GetStereoType)
                    If level > highestLevel Then
                        highestLevel = level
                    End If
                    v = v.MyNextSchemeEntry
                Loop
            Next entry
            ' The return type's position in StereoTypeStrings is used as its ENodeTypes value.
            Dim returnType As ENodeTypes = Array.IndexOf(StereoTypeStrings, MyReturnType)
            If SearchOrder(highestLevel) = "ALL" Then
                RecursiveSearch(folder, result, bCountOnly, hostDlg, parentItem, returnType, ENodeTypes.ETrial)
            Else
                Dim highestType As ENodeTypes = Array.IndexOf(StereoTypeStrings, SearchOrder(highestLevel))
                If Array.IndexOf(SearchOrder, MyReturnType) > Array.IndexOf(SearchOrder, StereoTypeStrings(highestType)) OrElse Array.IndexOf(SearchOrder, MyReturnType) < 0 Then
                    highestType = returnType
                End If
                RecursiveSearch(folder, result, bCountOnly, hostDlg, parentItem, returnType, highestType)
            End If
        End Sub
        ''' <summary>
        ''' Returns the first match found in this subtree, or Nothing. Ancestors use the result to
        ''' tell whether anything below matched.
        ''' </summary>
        Private Function RecursiveSearch(ByVal folder As String, ByRef result As List(Of String), ByVal bCountOnly As Boolean, ByRef hostDlg As Browser, ByRef parentItem As EclipseItem, ByVal returnType As ENodeTypes, ByVal highestType As ENodeTypes) As EclipseItem
            If hostDlg.bIsCancelled Then
                Return Nothing
            End If
            hostDlg.ShowProgress()
            Dim item As New EclipseItem(folder, parentItem, MySchemeVariables)
            If Not bCountOnly Then
                hostDlg.ShowFolder(item.Name, item.NodeType)
            End If
            Dim childItem As EclipseItem = Nothing
            Dim currentMatchItem As EclipseItem = Nothing
            ' At the target level, the count pass only counts. The search pass evaluates the item,
            ' reports it when it is of the return type, and returns it either way.
            If item.NodeType = highestType Then
                If bCountOnly Then
                    AsmSearchItemTotal += 1
                    Return Nothing
                Else
                    If SearchItem(item, Nothing) Then
                        If item.NodeType = returnType Then
                            hostDlg.AddResult(item)
                        End If
                        Return item
                    End If
                End If
            Else
                If item.IsFolder Then
                    Try
                        Dim strings() As String = Directory.GetDirectories(item.Folder)
                        For Each s As String In strings
                            ' An error inside one subfolder skips only that subfolder.
                            Try
                                childItem = RecursiveSearch(s, result, bCountOnly, hostDlg, item, returnType, highestType)
                            Catch ex As Exception
                                Continue For
                            End Try
                            If childItem IsNot Nothing Then
                                ' When this folder is itself of the return type, the first
                                ' matching child is reported and returned, and the remaining
                                ' subfolders are skipped.
                                If item.NodeType = returnType Then
                                    If Not bCountOnly Then
                                        hostDlg.AddResult(childItem)
                                    End If
                                    Return childItem
                                End If
                                ' Otherwise the first match is remembered and the scan continues,
                                ' so every subfolder is still searched.
                                If currentMatchItem Is Nothing Then
                                    currentMatchItem = childItem
                                End If
                            End If
                        Next s
                        ' A match in any subfolder means this folder's own files are not examined.
                        If currentMatchItem IsNot Nothing Then
                            Return currentMatchItem
                        End If
                    Catch ex As Exception

                    End Try
                End If
                ' Declared with upper bound -1, so the array starts empty and grows by one per new
                ' item.
                Dim folderFiles(-1) As EclipseItem
                Dim bIsSubject As Boolean, bIsTrial As Boolean
                For Each file As FileData In FastDirectoryEnumerator.EnumerateFiles(folder)
                    Dim sExt As String = Path.GetExtension(file.Name)
                    bIsSubject = Array.IndexOf(SubjectExtensionList, sExt) >= 0
                    bIsTrial = Array.IndexOf(TrialExtensionList, sExt) >= 0
                    If bIsTrial Or bIsSubject Then
                        Dim iIndex As Integer = Array.IndexOf(folderFiles, file.Path)
                        ' Adds a new item when no collected item matches this file or when the
                        ' matched one has the wrong subject or trial type. Otherwise the extension
                        ' joins the existing item, so the files that share a base name count as
                        ' one node.
                        If iIndex < 0 OrElse (bIsSubject AndAlso folderFiles(iIndex).NodeType <> ENodeTypes.ESubject) OrElse (bIsTrial AndAlso folderFiles(iIndex).NodeType <> ENodeTypes.ETrial) Then
                            ReDim Preserve folderFiles(folderFiles.Length)
                            folderFiles(folderFiles.Length - 1) = New EclipseItem(file.Path, item, MySchemeVariables)
                        Else
                            folderFiles(iIndex).AddExtension(sExt)
                        End If
                    End If
                Next file
                Dim c As EclipseItem
                For Each c In folderFiles
                    If hostDlg.bIsCancelled Then
                        Return Nothing
                    End If
                    ' When the return type is not trial and the search stops at subject level,
                    ' non-subject files are released without being evaluated.
                    If returnType <> ENodeTypes.ETrial AndAlso (highestType = ENodeTypes.ESubject AndAlso c.NodeType <> ENodeTypes.ESubject) Then
                        c.Dispose()
                    Else
                        If bCountOnly Then
                            AsmSearchItemTotal += 1
                        Else
                            ' Passes all of this folder's file items so the entries can inspect
                            ' the siblings.
                            If SearchItem(c, folderFiles) Then
                                If c.NodeType = returnType Then
                                    hostDlg.AddResult(c)
                                Else
                                    ' A match that is not of the return type is kept. A later such
                                    ' match replaces an earlier one.
                                    currentMatchItem = c
                                End If
                                c.Dispose()
                            End If
                        End If
                    End If
                Next c
                ' When this folder is of the return type, the last kept file match is reported,
                ' not the folder item itself.
                If Not bCountOnly AndAlso item.NodeType = returnType Then
                    If currentMatchItem IsNot Nothing Then
                        hostDlg.AddResult(currentMatchItem)
                    End If
                End If
                Return currentMatchItem
            End If
            ' Reached when the item at the target level fails SearchItem.
            Return Nothing
        End Function
    End Class
