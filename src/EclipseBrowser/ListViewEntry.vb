' Models the entries of a list view over an Eclipse-style data folder tree. A FolderEntry stands
' for a folder, and a TrialEntry stands for a group of files that share a stem, each entry holding
' the recognised files as EclipseExtension records. EclipseExtension classifies one path by its
' last extension and an optional numeric second extension, and ListViewEntry keeps what both kinds
' share: the parent link, the ENF sections and named metadata fields, the force-plate strikes and
' sorting driven by shared static settings. ReadENF parses an ENF file line by line and routes
' every key through SetENFEntry into fields or per-section lists, and SaveENF writes them back in
' a fixed order. FolderEntry.Initialize types a folder from the ENF files found under its name and
' may rename files or write a new ENF, then run itself again.
Imports System.IO
Imports FastDirectorySearch
Module ListViewEntryModule
    ''' <summary>
    ''' ANSI Win32 profile reader; in this module only ReadENF calls it, as a second way to read a
    ''' single value from the ENF file.
    ''' </summary>
    Private Declare Ansi Function GetPrivateProfileString Lib "kernel32" Alias "GetPrivateProfileStringA" (ByVal lpApplicationName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As String, ByVal nSize As Integer, ByVal lpFileName As String) As Integer

    'EclipseExtension: stores extension information for individual files found inside Eclipse folders
    Class EclipseExtension

        ''' <summary>
        ''' Position of the file's last extension in ExtensionsList, cast to EFileExtensions; it
        ''' stays at its default when the extension is not listed.
        ''' </summary>
        Private MyExtension As EFileExtensions
        ''' <summary>
        ''' -1 marks an unrecognised file, 0 a plain extension, and a positive value the numeric
        ''' second extension, e.g. "walk.3.c3d" gives 3 when ".c3d" is listed.
        ''' </summary>
        Private MyIndex As Integer = -1

        ''' <summary>
        ''' Look for extension of given file path in MyList. Return matching EclipseExtension, if it exists Return Nothing otherwise
        ''' </summary>
        ''' <param name="list"></param>
        ''' <param name="p"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function Find(ByRef list As List(Of EclipseExtension), ByVal p As String) As EclipseExtension
            ' Linear scan that matches through Equals(String), which reclassifies p and compares
            ' only the extension and the index. Two paths with different stems but the same
            ' extension pattern therefore find the same record.
            For Each ex As EclipseExtension In list
                If ex.Equals(p) Then
                    Return ex
                End If
            Next
            ' Nothing is returned for an empty list or when no record matches.
            Return Nothing
        End Function


        Sub New(ByVal p As String)
            ' The lookup lowercases the extension first, so it can only match entries that are
            ' stored in lowercase in ExtensionsList.
            Dim extIndex As Integer = Array.IndexOf(ExtensionsList, Path.GetExtension(p).ToLower)
            If extIndex >= 0 Then
                MyExtension = extIndex
                ' MyExtension must be assigned before GetSecondExtension runs, because that method
                ' returns 0 for AVI files without parsing anything.
                MyIndex = GetSecondExtension(p)
            Else
                MyIndex = -1
            End If
        End Sub

        ''' <summary>
        ''' True for a plain or numbered extension. A negative second extension such as "a.-1.c3d"
        ''' parses to -1, and that also counts as not valid.
        ''' </summary>
        Public ReadOnly Property Valid() As Boolean
            Get
                Return MyIndex >= 0
            End Get
        End Property

        Public ReadOnly Property Index() As Integer
            Get
                Return MyIndex
            End Get
        End Property

        ''' <summary>
        ''' Maps the file to an image-list index. Non-C3D files and plain C3D files go through
        ''' MapToImageList, and C3D files numbered 1 to 4 become 5 + index, e.g. ".3.c3d" gives 8.
        ''' Other C3D numbers give -1, which GetFileSymbolIndices skips.
        ''' </summary>
        Public ReadOnly Property FileSymbolIndex() As Integer
            Get
                If MyExtension <> EFileExtensions.C3D OrElse MyIndex = 0 Then
                    Return MapToImageList(MyExtension)
                ElseIf MyExtension = EFileExtensions.C3D AndAlso MyIndex >= 1 AndAlso MyIndex <= 4 Then
                    Return 5 + MyIndex
                Else
                    Return -1
                End If
            End Get
        End Property

        Public ReadOnly Property Extension() As EFileExtensions
            Get
                Return MyExtension
            End Get
        End Property


        ''' <summary>
        ''' Rebuilds the suffix that GetPath appends to a stem: empty when invalid, the listed
        ''' extension when the index is 0, otherwise "." + index + extension, e.g. index 2 gives
        ''' ".2" followed by the listed extension.
        ''' </summary>
        Public ReadOnly Property ExtensionString() As String
            Get
                If MyIndex < 0 Then
                    Return String.Empty
                ElseIf MyIndex = 0 Then
                    Return ExtensionsList(MyExtension)
                Else
                    Return "." + MyIndex.ToString + ExtensionsList(MyExtension)
                End If
            End Get
        End Property


        ''' <summary>
        ''' The label text is followed by the extension in parentheses. A numbered C3D file reads
        ''' C3DVersionStrings(index - 1), so index 1 uses element 0, and a numbered non-C3D file
        ''' gets an empty string.
        ''' </summary>
        Public ReadOnly Property Description() As String
            Get
                If MyIndex = 0 Then
                    Return FileDescList(MyExtension) & "(" & ExtensionsList(MyExtension) & ")"
                ElseIf MyIndex > 0 AndAlso MyExtension = EFileExtensions.C3D Then
                    Return C3DVersionStrings(MyIndex - 1) & "(" & ExtensionsList(MyExtension) & ")"
                Else
                    Return String.Empty
                End If
            End Get
        End Property

        ''' <summary>
        ''' Removes the last extension and parses the one before it. "run.2.c3d" gives 2, while
        ''' "run.c3d" and "run.bak.c3d" give 0. The AVI test uses this instance's MyExtension, so in
        ''' Equals it depends on the stored record and not on p.
        ''' </summary>
        Private Function GetSecondExtension(ByVal p As String) As Integer
            If MyExtension = EFileExtensions.AVI Then Return 0
            Dim j As Integer = 0
            Dim ext As String
            ' Path.GetExtension of the stem is empty when there is no inner dot, and ".x"
            ' otherwise; Substring(1) drops that dot before parsing.
            ext = Path.GetExtension(Path.GetFileNameWithoutExtension(p))
            If ext.Length = 0 OrElse Not Integer.TryParse(ext.Substring(1), j) Then
                Return 0
            Else
                Return j
            End If
        End Function

        ''' <summary>
        ''' A string is compared by classifying it the same way the constructor does. Another
        ''' EclipseExtension is equal only when it is the same instance, so List.Remove(ex) removes
        ''' by reference.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If TypeOf obj Is String Then
                Dim p As String = CType(obj, String)
                Dim extIndex As Integer = Array.IndexOf(ExtensionsList, Path.GetExtension(p).ToLower)
                Return extIndex = MyExtension AndAlso MyIndex = GetSecondExtension(p)
            ElseIf TypeOf obj Is EclipseExtension Then
                Return (obj Is Me)
            Else : Return False
            End If
        End Function

    End Class


    ''' <summary>
    ''' Provides basic interface for instances of ListView Entries
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public MustInherit Class ListViewEntry
        Implements IComparable
        ''' <summary>
        ''' Besides picking the column, CompareTo uses this value directly as an index into
        ''' MyENFStrings for the metadata columns. Those EColumnType values must therefore line up
        ''' with the array positions.
        ''' </summary>
        Public Shared SortBy As EColumnType = EColumnType.Name
        Public Shared bSortAscending As Boolean = True
        ''' <summary>
        ''' While this is True, CompareTo orders by node type and then by date or name, and ignores
        ''' SortBy. CompareTo also sets it for a moment to break ties in column sorts.
        ''' </summary>
        Public Shared bSortByDefault As Boolean = True
        ''' <summary>
        ''' Integer key into MyFPStrikes that is used when sorting by the force-plate column.
        ''' </summary>
        Public Shared SortByFPColumn As Integer = 0

        Public Property Name() As String
            Get
                Return MyName
            End Get
            Set(ByVal value As String)
                MyName = value
            End Set
        End Property
        Private MyIsSelected As Boolean = False
        ''' <summary>
        ''' One ENFEntry per ENF section, in file order. It holds the keys that SetENFEntry does not
        ''' route into named fields.
        ''' </summary>
        Private MyENFValues As New ArrayList()
        ''' <summary>
        ''' Set when an ENF file is added or inspected, derived by SaveENF when the file does not
        ''' exist, and updated by RenameAllFilesInFolder when the ENF file is moved.
        ''' </summary>
        Protected MyENFPath As String = ""

        ''' <summary>
        ''' The files that make up this entry. TrialEntry.AddExtension checks with Find before
        ''' adding, and FolderEntry.Initialize clears the list before it scans again.
        ''' </summary>
        Protected MyListOfEntryExtensions As New List(Of EclipseExtension)

        Protected MyName As String = ""
        Protected MyDisplayInList As Boolean = True
        ''' <summary>
        ''' DateTime's default value (compared as Nothing) means no creation time has been set yet.
        ''' It is filled from file times, from the ENF date key, or from the folder itself.
        ''' </summary>
        Public MyCreatedTime As DateTime
        Public MyModifiedTime As DateTime

        ''' <summary>
        ''' The named metadata fields. SetENFEntry fills them from the info section, GetENFEntry
        ''' reads them back, and SaveENF writes them.
        ''' </summary>
        Private Desc As New StringENFEntry()
        Private Notes As New StringENFEntry()
        Private Classification As New StringENFEntry()
        Private TrialType As New StringENFEntry()
        Private Gender As New StringENFEntry()
        Private Side As New StringENFEntry()
        Private Diagnosis As New StringENFEntry()
        Private Injury As New StringENFEntry()
        Private Activity As New StringENFEntry()
        Private Pathology As New StringENFEntry()
        Protected MyStereotypeFromENF As String = ""
        ''' <summary>
        ''' VB runs instance initializers in declaration order, so the fields above already exist
        ''' when this array is built, and writes to them show through it. The Nothing slots are
        ''' columns that no field backs.
        ''' </summary>
        Public MyENFStrings As StringENFEntry() = _
            {Nothing, Nothing, Nothing, Nothing, Desc,
            Notes, TrialType, Nothing, Classification,
            Gender, Side, Diagnosis, Injury, Pathology,
            Activity}
        Public MyChildCount As Integer = 0
        ''' <summary>
        ''' Taken from the AsmNextID counter in the constructor, so each entry gets the next number.
        ''' </summary>
        Public MyID As Integer
        Public MyParentNode As ListViewEntry = Nothing
        Public MyIsMarked As Boolean = False
        Public MyShowPath As Boolean = False
        ''' <summary>
        ''' Keys are boxed Integer column numbers and values are FPENFEntry objects; SetENFEntry
        ''' fills it from keys such as "FP3".
        ''' </summary>
        Public MyFPStrikes As New Hashtable
        Public MustOverride Sub AddExtension(ByVal p As String)
        Protected MustOverride Function Rename(ByVal newName As String) As Boolean
        Public MustOverride Function GetNodeType() As ENodeTypes
        Public MustOverride Function GetPath(Optional ByVal index As Integer = -1, Optional ByVal IncludeStemInFolderPath As Boolean = False) As String
        Public MustOverride Sub Delete()
        ''' <summary>
        ''' Collects the image indices of all recorded files and leaves out -1. CompareTo uses the
        ''' count for the Files column.
        ''' </summary>
        Public Function GetFileSymbolIndices() As ArrayList
            Dim Symbols As New ArrayList
            Dim s As Integer
            For Each f As EclipseExtension In MyListOfEntryExtensions
                s = f.FileSymbolIndex
                If s >= 0 Then
                    Symbols.Add(s)
                End If
            Next
            Return Symbols
        End Function
        ''' <summary>
        ''' Joins node names with "/" from just below the database node down to this node. The
        ''' database contributes "", so database &gt; P1 &gt; S1 gives "P1/S1". Without a database
        ''' ancestor, the topmost name starts the chain.
        ''' </summary>
        Private Function GetInternalPath() As String
            If GetNodeType() = ENodeTypes.EEclipseDatabase Then
                Return ""
            ElseIf MyParentNode IsNot Nothing Then
                Dim path As String = MyParentNode.GetInternalPath()
                If Not String.IsNullOrEmpty(path) Then
                    path = path & "/"
                End If
                Return path & Name
            Else
                Return Name
            End If
        End Function

        ''' <summary>
        ''' Walks p up one directory at a time until it equals this entry's path, ignoring case. For
        ''' path "C:\Data" and p "C:\Data\P1\t.c3d", the match comes after two steps.
        ''' GetDirectoryName of a root yields Nothing, which ends the walk with False.
        ''' </summary>
        Public Function IsRootOf(ByVal p As String) As Boolean
            If String.IsNullOrEmpty(p) Then
                Return False
            ElseIf p.ToLower = GetPath().ToLower Then
                Return True
            Else
                Return IsRootOf(Path.GetDirectoryName(p))
            End If
        End Function

        ''' <summary>
        ''' Returns the nearest database ancestor, or this entry if it is the database itself. It
        ''' returns Nothing when the chain ends without one.
        ''' </summary>
        Public Function GetRoot() As ListViewEntry
            If GetNodeType() = ENodeTypes.EEclipseDatabase Then
                Return Me
            ElseIf MyParentNode IsNot Nothing Then
                Return MyParentNode.GetRoot()
            Else
                Return Nothing
            End If
        End Function

        Friend ReadOnly Property NameWithInternalPath() As String
            Get
                If MyParentNode IsNot Nothing Then
                    ' The parent's internal path appears in parentheses, e.g. "T1 (P1/S1)"; under
                    ' the database node directly it reads "T1 ()".
                    Return Name & " (" & MyParentNode.GetInternalPath() & ")"
                Else
                    Return Name
                End If
            End Get
        End Property

        Public Property Selected() As Boolean
            Get
                Return MyIsSelected
            End Get
            Set(ByVal value As Boolean)
                MyIsSelected = value
            End Set
        End Property
        ''' <summary>
        ''' With Section Nothing, returns all section names joined by ";". Otherwise it returns the
        ''' keys of the first section that SubstringsEqual matches. The "&lt;stereotype&gt;_INFO"
        ''' section also gets the fixed field keys placed in front.
        ''' </summary>
        Public Function EnumENFEntries(ByVal Section As String) As String
            Dim s As String = ""
            If MyENFValues.Count = 0 Then
                If Section Is Nothing Then
                    s = s & "Node Information" & ";" 'add the default section
                Else
                    s = s & "TYPE" & ";"
                End If
                ' This early return also skips the fixed _INFO keys below, so a node with no
                ' stored sections gets only the single default name.
                Return s
            Else
                For Each e As ENFEntry In MyENFValues
                    If Section Is Nothing Then 'return all section names
                        s = s & e.GetSection() & ";"
                    ElseIf SubstringsEqual(Section, e.GetSection()) Then 'return all keys for specified secftion
                        s = s & e.EnumKeys()
                        ' Only the first matching section contributes keys.
                        Exit For
                    End If
                Next
            End If
            'add some default keys in Section_INFO section
            If Section = GetStereoType() & "_INFO" Then
                Dim d As String = ""
                d = d & "DESCRIPTION" & ";"
                d = d & "NOTES" & ";"
                d = d & "STAGES" & ";"
                d = d & "GENDER" & ";"
                d = d & "SIDE" & ";"
                d = d & "DIAGNOSIS" & ";"
                d = d & "INJURY" & ";"
                d = d & "ACTIVITY" & ";"
                d = d & "PATHOLOGY" & ";"
                d = d & "CREATIONDATEANDTIME" & ";"
                ' The fixed keys come first and are followed by any keys stored for that section.
                s = d & s
            End If
            Return s
        End Function

        Public Function GetENFPath() As String
            Return MyENFPath
        End Function

        ''' <summary>
        ''' Matching goes through Equals(String), so any path with the same extension and number
        ''' removes the record. It returns False when nothing matched.
        ''' </summary>
        Public Function FileDeleted(ByVal p As String) As Boolean
            Dim ex As EclipseExtension
            ex = EclipseExtension.Find(MyListOfEntryExtensions, p)
            If ex IsNot Nothing Then
                MyListOfEntryExtensions.Remove(ex)
                Return True
            Else
                Return False
            End If
        End Function


        Public Sub New()
            AsmNextID += 1
            ' IDs rise by one for each entry constructed, whatever its subclass.
            MyID = AsmNextID
        End Sub

        ''' <summary>
        ''' The watcher is switched off so that the file moves made by the subclass Rename raise no
        ''' events, and it is switched back on afterwards.
        ''' </summary>
        Public Function Rename(ByVal newName As String, ByRef watcherToDisable As FileSystemWatcher) As Boolean
            watcherToDisable.EnableRaisingEvents = False
            Dim ret As Boolean = Rename(newName)
            watcherToDisable.EnableRaisingEvents = True
            Return ret
        End Function

        Public Function GetNodeTypeString() As String
            ' SaveENF uses this type string to build a new ENF file name.
            Return NodeTypes(GetNodeType).GetDefaultTypeString
        End Function

        ''' <summary>
        ''' Returns the description of the first file whose image index equals index, or Nothing
        ''' when none does.
        ''' </summary>
        Public Function GetDescriptionFromImageIndex(ByVal index As Integer) As String
            For Each ex As EclipseExtension In MyListOfEntryExtensions
                If ex.FileSymbolIndex = index Then
                    Return ex.Description
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' index is an image index from FileSymbolIndex and not an ExtensionsList position. GetPath
        ''' reads ExtensionString from the result.
        ''' </summary>
        Public Function GetExtensionFromImageIndex(ByVal index As Integer) As EclipseExtension
            For Each ex As EclipseExtension In MyListOfEntryExtensions
                If ex.FileSymbolIndex = index Then
                    Return ex
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' The result names the "&lt;stereotype&gt;_INFO" section and is written as TYPE in node
        ''' information. Unknown types give "", so their info section is just "_INFO".
        ''' </summary>
        Public Function GetStereoType() As String
            Select Case GetNodeType()
                Case ENodeTypes.EEclipseDatabase : Return "ECLIPSEDATABASE"
                Case ENodeTypes.EPatientClassification : Return "PATIENT_CLASSIFICATION"
                Case ENodeTypes.EPatient : Return "SUBJECT"
                Case ENodeTypes.ESession : Return "SESSION"
                Case ENodeTypes.ETrial : Return "TRIAL"
                Case ENodeTypes.EReport : Return "REPORT"
                Case Else : Return ""
            End Select
        End Function

        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo

            Dim other As ListViewEntry = TryCast(obj, ListViewEntry)
            If other Is Nothing Then Throw New Exception("INVALID TYPE EXCEPTION IN ListViewEntry.CompareTo()")
            'do simple case comparison by type first
            If GetNodeType() <> other.GetNodeType() Then Return GetNodeType() - other.GetNodeType()

            Dim compare As Integer = 0
            'do complex case comparisons
            'if we're at default sorting, compare by date and name...
            If bSortByDefault Then
                Select Case GetNodeType()
                    Case ENodeTypes.ETrial : compare = MyCreatedTime.CompareTo(other.MyCreatedTime)
                    Case ENodeTypes.ESession : compare = -MyCreatedTime.CompareTo(other.MyCreatedTime)
                    Case Else : compare = MyName.CompareTo(other.MyName)
                End Select
            Else

                'otherwise default to name but use the proper sort column
                Select Case SortBy
                    Case EColumnType.Created
                        compare = MyCreatedTime.CompareTo(other.MyCreatedTime)
                    Case EColumnType.Modified
                        compare = MyModifiedTime.CompareTo(other.MyModifiedTime)
                    Case EColumnType.Description, _
                         EColumnType.Notes, _
                         EColumnType.Type, _
                         EColumnType.Classification, _
                         EColumnType.Gender, _
                         EColumnType.Side, _
                         EColumnType.Diagnosis, _
                         EColumnType.Injury, _
                         EColumnType.Pathology, _
                         EColumnType.Activity
                        ' Compares the MyString values of the two entries in the chosen metadata
                        ' column.
                        compare = MyENFStrings(SortBy).MyString.CompareTo(other.MyENFStrings(SortBy).MyString)
                    Case EColumnType.Files
                        compare = GetFileSymbolIndices.Count.CompareTo(other.GetFileSymbolIndices.Count)
                    Case EColumnType.ForcePlate
                        ' When either entry lacks a strike for the column, the result is 0, and
                        ' the tie-break below takes over.
                        If MyFPStrikes.Contains(SortByFPColumn) AndAlso other.MyFPStrikes.Contains(SortByFPColumn) Then
                            Dim a, b As String
                            a = CType(MyFPStrikes(SortByFPColumn), FPENFEntry).MyString
                            b = CType(other.MyFPStrikes(SortByFPColumn), FPENFEntry).MyString
                            compare = a.CompareTo(b)
                        Else : compare = 0
                        End If
                    Case Else
                        compare = MyName.CompareTo(other.MyName)
                End Select

            End If

            ' The flip turns ascending results into descending ones; 0 stays 0.
            If Not bSortAscending Then compare = -compare
            ' A tie in a column sort is resolved by calling again with default ordering. The
            ' shared flag is True only for that nested call, and the nested result already
            ' includes the direction flip. Two trials with equal descriptions sorted descending
            ' therefore come out by created time, descending.
            If compare = 0 AndAlso Not bSortByDefault Then
                bSortByDefault = True
                compare = CompareTo(obj)
                bSortByDefault = False
            End If
            Return compare

        End Function

        ''' <summary>
        ''' The base class refuses every type change; FolderEntry overrides this to store the type
        ''' and save an ENF.
        ''' </summary>
        Public Overridable Function SetNodeType(ByVal nodetype As ENodeTypes) As Boolean
            Return False
        End Function

        ''' <summary>
        ''' Returns the string for the entry corresponding to <paramref name="Section"/> and <paramref name=" Key"/>
        ''' </summary>
        ''' <param name="Section"></param>
        ''' <param name="Key"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GetENFEntry(ByVal Section As String, ByVal Key As String) As Object

            ' Named keys are answered from fields whatever Section is given. TYPE is the exception
            ' and is answered from a field only for the "<stereotype>_INFO" section.
            Select Case Key

                Case "CREATIONDATEANDTIME"
                    ' Produces six unpadded integers as year,month,day,hour,minute,second, the
                    ' layout that SetENFEntry splits and parses.
                    Dim d1 As String() = {MyCreatedTime.Year.ToString, MyCreatedTime.Month.ToString, _
                                    MyCreatedTime.Day.ToString, MyCreatedTime.Hour.ToString, _
                                    MyCreatedTime.Minute.ToString, MyCreatedTime.Second.ToString}
                    Return String.Join(",", d1)
                Case "DESCRIPTION" : Return Desc.MyString
                Case "NOTES" : Return Notes.MyString
                Case "STAGES" : Return Classification.MyString
                Case "GENDER" : Return Gender.MyString
                Case "SIDE" : Return Side.MyString
                Case "DIAGNOSIS" : Return Diagnosis.MyString
                Case "INJURY" : Return Injury.MyString
                Case "ACTIVITY" : Return Activity.MyString
                Case "PATHOLOGY" : Return Pathology.MyString
                Case "TYPE"
                    'NOTE: this should be handled earlier
                    If Section = GetStereoType() & "_INFO" Then
                        Return TrialType.MyString
                    End If
            End Select

            ' The number after "FP" selects the strike column. A missing column, a parse error or
            ' a string not found in ForceplateStrikeStrings all give ForceplateStrikeCodes(0).
            If IsSubstring(Key, "FP") Then
                Try
                    Dim col As Integer = Integer.Parse(Key.Substring("FP".Length))
                    If MyFPStrikes.Contains(col) Then
                        Dim fpei As FPENFEntry = CType(MyFPStrikes(col), FPENFEntry)
                        Dim i As Integer = System.Array.IndexOf(ForceplateStrikeStrings, fpei.MyString)
                        If i >= 0 Then
                            Return ForceplateStrikeCodes(i)
                        End If
                    End If
                Catch ex As Exception
                End Try
                Return ForceplateStrikeCodes(0)
            End If
            'Return string value if the key refers to an ENFEntry in the ENF file from which this node was created

            For Each e As ENFEntry In MyENFValues
                If e.IsSameSection(Section) Then
                    Return e.GetValue(Key)
                End If
            Next

            ' Nothing is returned when no stored section matches.
            Return Nothing

        End Function

        ''' <summary>
        ''' Sets <paramref name="Key"/> of <paramref name="Section"/> to <paramref name="Value"/>. The
        ''' keys that SaveENF writes itself go to their fields; any other key is kept by section in
        ''' MyENFValues. Returns False if the key could not be set.
        ''' </summary>
        Public Function SetENFEntry(ByVal Section As String, ByVal Key As String, ByVal Value As String) As Boolean
            ' Empty or Nothing section or key names are refused.
            If String.IsNullOrEmpty(Section) OrElse String.IsNullOrEmpty(Key) Then Return False
            Dim entry As ENFEntry = Nothing
            ' Unlike EnumENFEntries, this lookup uses exact string equality on the section name.
            For Each e As ENFEntry In MyENFValues
                If e.GetSection() = Section Then
                    entry = e
                    Exit For
                End If
            Next
            ' The section is created even when its keys end up in named fields. Every section seen
            ' in a file is therefore kept, and SaveENF writes its header again.
            If entry Is Nothing Then
                entry = New ENFEntry(Section)
                MyENFValues.Add(entry)
            End If
            ' The node-type value is kept for FindNodeTypeFromStereoTypeInENF. The name key is
            ' accepted but dropped, because SaveENF writes NAME from MyName.
            If Section = ENF_NodeInformation Then
                Select Case Key
                    Case ENF_NodeType
                        MyStereotypeFromENF = Value
                        Return True
                    Case ENF_NAME
                        Return True
                End Select
            ElseIf Section = GetStereoType() & ENF_INFO_EXTENSION Then
                Dim field As StringENFEntry = Nothing
                Select Case Key
                    Case ENF_DESCRIPTION : field = Desc
                    Case ENF_NOTES : field = Notes
                    Case ENF_STAGES : field = Classification
                    Case ENF_TrialType : field = TrialType
                    Case ENF_GENDER : field = Gender
                    Case ENF_SIDE : field = Side
                    Case ENF_DIAGNOSIS : field = Diagnosis
                    Case ENF_INJURY : field = Injury
                    Case ENF_PATHOLOGY : field = Pathology
                    Case ENF_ACTIVITY : field = Activity
                    Case ENF_CREATIONDATEANDTIME
                        ' Written by GetENFDateString as year,month,day,hour,minute,second
                        Dim d As String() = Value.Split(","c)
                        Try
                            MyCreatedTime = New DateTime(CInt(d(0)), CInt(d(1)), CInt(d(2)), CInt(d(3)), CInt(d(4)), CInt(d(5)))
                        Catch ex As Exception
                            Return False
                        End Try
                        Return True
                End Select
                If field IsNot Nothing Then
                    field.MyString = Value
                    Return True
                End If
                Dim col As Integer
                ' E.g. "FP3" stores a new FPENFEntry under column 3 and replaces any earlier one.
                ' FP keys without a number fall through to the section list.
                If Key.StartsWith(ENF_FP) AndAlso Integer.TryParse(Key.Substring(ENF_FP.Length), col) Then
                    MyFPStrikes(col) = New FPENFEntry(Value)
                    Return True
                End If
            End If
            ' Any key not captured above is appended to the section's own key list.
            entry.AddKey(Key, Value)
            Return True
        End Function

        ''' <summary>
        ''' Save this entry in ENF format to the file located at MyENFPath
        ''' </summary>
        ''' <returns>Returns True upon successful Write, False otherwise.
        ''' Note that this write will overwrite any preexisting ENF files...
        ''' </returns>
        ''' <remarks></remarks>
        Public Function SaveENF() As Boolean
            ' A new path is derived only when the current file does not exist. For a folder it is
            ' "<folder>\<name>", for a trial the stem, followed by "." + type string + the ENF
            ' extension.
            If Not File.Exists(MyENFPath) Then
                If Me.GetType() Is GetType(FolderEntry) Then
                    MyENFPath = Path.Combine(GetPath, MyName)
                Else : MyENFPath = GetPath()
                End If
                MyENFPath = MyENFPath & "." & GetNodeTypeString() & ExtensionsList(EFileExtensions.ENF)
            End If

            Try
                ' CreateText replaces any existing file at that path.
                Dim s As StreamWriter = _
                    IO.File.CreateText(MyENFPath)
                'write in order: node info, info section, then everything else (this will be overwritten below if it exists...)
                Dim k As String = GetStereoType() & "_INFO"
                Dim nodeInfoExists As Boolean = False
                Dim generalInfoExists As Boolean = False

                For Each entry As ENFEntry In MyENFValues
                    If entry.GetSection() = "Node Information" Then nodeInfoExists = True
                    If entry.GetSection() = k Then generalInfoExists = True
                Next
                ' Both standard sections are guaranteed, and new ones are inserted at positions 0
                ' and 1. This changes MyENFValues for good, and existing sections keep their
                ' relative order.
                If Not nodeInfoExists Then MyENFValues.Insert(0, New ENFEntry("Node Information"))
                If Not generalInfoExists Then MyENFValues.Insert(1, New ENFEntry(k))

                For Each entry As ENFEntry In MyENFValues
                    s.WriteLine(GetENFSectionString(entry))

                    'Write generic sections
                    Select Case entry.GetSection
                        Case "Node Information" 'need to at least write the section header now and NODE_TYPE/NAME/
                            ' TYPE is written from the current node type, not from any stereotype
                            ' read from the file.
                            s.WriteLine(GetENFKeyString("TYPE", GetStereoType))
                            s.WriteLine(GetENFKeyString("NAME", MyName))
                        Case k
                            ' The info section is written from the named fields, in a fixed order.
                            s.WriteLine(GetENFKeyString("DESCRIPTION", Desc.MyString))
                            s.WriteLine(GetENFKeyString("NOTES", Notes.MyString))
                            s.WriteLine(GetENFKeyString("STAGES", Classification.MyString))
                            s.WriteLine(GetENFKeyString("TYPE", TrialType.MyString))
                            s.WriteLine(GetENFKeyString("GENDER", Gender.MyString))
                            s.WriteLine(GetENFKeyString("SIDE", Side.MyString))
                            s.WriteLine(GetENFKeyString("DIAGNOSIS", Diagnosis.MyString))
                            s.WriteLine(GetENFKeyString("INJURY", Injury.MyString))
                            s.WriteLine(GetENFKeyString("PATHOLOGY", Pathology.MyString))
                            s.WriteLine(GetENFKeyString("ACTIVITY", Activity.MyString))
                            s.WriteLine(GetENFDateString("CREATIONDATEANDTIME", MyCreatedTime))
                            ' Strike lines appear in Hashtable enumeration order, which does not
                            ' follow the column numbers.
                            For Each kvp As DictionaryEntry In MyFPStrikes
                                s.WriteLine(GetENFKeyString("FP" & kvp.Key.ToString, CType(kvp.Value, FPENFEntry).MyString))
                            Next
                    End Select

                    'Write general section contents
                    For i As Integer = 0 To entry.GetKeyCount() - 1
                        s.WriteLine(GetENFKeyString(entry.GetKey(i), entry.GetValue(i)))
                    Next
                Next
                s.Close()
                Return True
            Catch ex As Exception
                ' Any failure, including failure to create the file, yields False.
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Read and save the contents of the ENF file at MyENFPath
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub ReadENF()
            ' A fixed 1024-character receiving buffer for GetPrivateProfileString; the API copies
            ' no more than nSize - 1 characters.
            Dim len As Integer = 1024
            Dim s As New String(" "c, len)
            ' Stored sections are cleared before opening, so a file that cannot be read leaves the
            ' node with none.
            MyENFValues.Clear()
            Dim textString As String
            Try
                Using s1 As StreamReader = File.OpenText(MyENFPath)
                Dim curSection As String = ""
                Dim lhs As String = ""
                Dim rhs As String = ""
                Dim l As Integer
                Do
                    textString = s1.ReadLine
                    If textString Is Nothing Then
                        Exit Do
                    End If
                    ' A section line starts with "[", and its name is the trimmed text up to the
                    ' "]" that follows. Key lines before the first section are ignored.
                    If textString.Trim.StartsWith("[") AndAlso textString.IndexOf("]") > 0 Then
                        'replace the current section name with this if we have a section...
                        textString = textString.Substring(textString.IndexOf("[") + 1)
                        ' E.g. "[Node Information]" becomes "Node Information" after cutting at
                        ' the brackets and trimming.
                        textString = textString.Substring(0, textString.IndexOf("]"))
                        textString = textString.Trim
                        curSection = textString
                    Else
                        'otherwise, set the current key
                        If Not curSection = "" Then
                            ' Lines without "=" are skipped. The split is at the first "=", so
                            ' "NOTES=a=b" gives key NOTES and value "a=b".
                            If textString.IndexOf("=") >= 0 Then
                                lhs = textString.Substring(0, textString.IndexOf("="))
                                rhs = textString.Substring(textString.IndexOf("=") + 1)
                                ' When the value contains this marker character, it is read again
                                ' through the profile API by section and untrimmed key. l is the
                                ' count of characters copied into the buffer.
                                If rhs.Contains("�") Then
                                    l = GetPrivateProfileString(curSection, lhs, "", s, len, MyENFPath)
                                    rhs = s.Substring(0, l)
                                End If
                                lhs = lhs.Trim
                                rhs = rhs.Trim
                                ' The result is ignored, so for example a bad date value leaves
                                ' the earlier creation time in place.
                                SetENFEntry(curSection, lhs, rhs)
                            End If

                        End If
                    End If
                Loop
                End Using
            Catch e As Exception
                'no message...
            End Try
        End Sub

        Public Property DisplayInList() As Boolean
            Get
                Return MyDisplayInList
            End Get
            Set(ByVal value As Boolean)
                MyDisplayInList = value
            End Set
        End Property

        ''' <summary>
        ''' Moves every "&lt;oldName&gt;.*" file in the folder to newName. It keeps one inner
        ''' extension and the lowercased last one, so "walk.2.C3D" becomes "&lt;new&gt;.2.c3d",
        ''' while "a.b.c.c3d" becomes "&lt;new&gt;.c.c3d".
        ''' </summary>
        Protected Function RenameAllFilesInFolder(ByVal folderPath As String, ByVal oldName As String, ByVal newName As String) As Boolean
            Dim oldStem As String
            Dim oldExt, newPath As String
            For Each dat As FastDirectorySearch.FileData In FastDirectoryEnumerator.EnumerateFiles(folderPath, oldName & ".*")
                oldStem = Path.GetFileNameWithoutExtension(dat.Name)
                oldExt = Path.GetExtension(dat.Name).ToLower
                Dim oldSecondExt As String = ""
                If Path.GetExtension(oldStem).Length > 0 Then
                    oldSecondExt = Path.GetExtension(oldStem)
                    oldStem = Path.GetFileNameWithoutExtension(oldStem)
                End If
                newPath = Path.GetDirectoryName(dat.Path) & _
                         Path.DirectorySeparatorChar & newName & oldSecondExt & oldExt
                Try
                    IO.File.Move(dat.Path, newPath)
                    ' Keeps MyENFPath on the moved ENF file, so that a later SaveENF writes there.
                    If oldExt = ExtensionsList(EFileExtensions.ENF) Then MyENFPath = newPath
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Rename failed", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    ' The first failed move shows a message and stops; files that were already
                    ' moved keep their new names.
                    Return False
                End Try
            Next
            Return True
        End Function

    End Class


    ''' <summary>
    ''' Implements ListViewEntry as a trial entry (i.e., this node represents the end of a number of extensions under some Eclipse folder node )
    ''' </summary>
    ''' <remarks></remarks>
    Public Class TrialEntry
        Inherits ListViewEntry

        ''' <summary>
        ''' Directory plus entry name, with no extension. Each file of the trial is this stem
        ''' followed by its ExtensionString.
        ''' </summary>
        Private MyStemPath As String
        Public ReadOnly Property StemPath() As String
            Get
                Return MyStemPath
            End Get
        End Property

        Public Sub New(ByVal n As String, ByVal path As String, ByRef Parent As ListViewEntry)
            MyName = n
            ' This runs before MyStemPath and MyParentNode are set, and it may already read an ENF
            ' file into this entry.
            Me.AddExtension(path)
            MyStemPath = IO.Path.GetDirectoryName(path) &
                IO.Path.DirectorySeparatorChar & n
            Dim p As ListViewEntry
            p = Parent
            ' Climbs from Parent itself to the nearest session ancestor. A trial found in a
            ' subfolder of a session is attached to the session, and it falls back to Parent when
            ' there is no session.
            Do While p IsNot Nothing AndAlso p.GetNodeType <> ENodeTypes.ESession
                p = p.MyParentNode
            Loop
            If p IsNot Nothing Then MyParentNode = p Else MyParentNode = Parent
        End Sub

        Public Function FileBelongsToTrial(ByVal fullPath As String) As Boolean
            ' Only a last extension that appears exactly in ExtensionsList qualifies, without
            ' lowercasing. All extensions are then removed, e.g. "D:\S\walk.2.c3d" becomes
            ' "D:\S\walk" and is compared case-sensitively with the stem.
            If Array.IndexOf(ExtensionsList, Path.GetExtension(fullPath)) >= 0 Then
                While Not String.IsNullOrEmpty(Path.GetExtension(fullPath))
                    fullPath = Path.Combine( _
                    Path.GetDirectoryName(fullPath), _
                    Path.GetFileNameWithoutExtension(fullPath))
                End While
                Return MyStemPath = fullPath
            Else
                Return False
            End If
        End Function

        Public Overrides Sub AddExtension(ByVal p As String)
            ' A path that matches an existing record is ignored, so each extension pattern is
            ' recorded once.
            Dim ex As EclipseExtension = EclipseExtension.Find(MyListOfEntryExtensions, p)
            If ex Is Nothing Then
                ex = New EclipseExtension(p)
                If ex.Valid Then MyListOfEntryExtensions.Add(ex)
                Dim fileTime As DateTime = File.GetCreationTime(p)
                ' Keeps the earliest creation time among the trial's files. It is updated even
                ' when the file's extension is not valid.
                If MyCreatedTime = Nothing OrElse fileTime < MyCreatedTime Then
                    MyCreatedTime = fileTime
                End If
                Select Case ex.Extension
                    Case EFileExtensions.ENF
                        MyENFPath = p
                        ReadENF()
                    Case EFileExtensions.C3D
                        MyModifiedTime = File.GetLastWriteTime(p)
                End Select
            End If
        End Sub

        Public Sub RemoveExtension(ByVal p As String)
            Dim ex As EclipseExtension = _
                                EclipseExtension.Find(MyListOfEntryExtensions, p)
            If ex IsNot Nothing Then
                MyListOfEntryExtensions.Remove(ex)
            End If
        End Sub

        ''' <summary>
        ''' The first valid record in the list decides the type through ExtensionsToTypeMap, so the
        ''' order in which files were added matters. An empty list gives unknown.
        ''' </summary>
        Public Overrides Function GetNodeType() As ENodeTypes
            For Each fe As EclipseExtension In MyListOfEntryExtensions
                If fe.Valid Then
                    Return ExtensionsToTypeMap(fe.Extension)
                End If
            Next
            Return ENodeTypes.EUnknownNode
        End Function

        Public Overrides Function GetPath(Optional ByVal index As Integer = -1, Optional ByVal IncludeStemInFolderPath As Boolean = False) As String
            ' index is an image index; the stem gets the suffix of the file that has that index.
            If index >= 0 AndAlso index < ExtensionsList.Length Then
                Return MyStemPath & GetExtensionFromImageIndex(index).ExtensionString
            Else
                Return MyStemPath
            End If
        End Function

        ''' <summary>
        ''' Rename this node, assuming the new name is identical to the stem of all the files of which it is comprised...
        ''' </summary>
        ''' <param name="newName"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Protected Overrides Function Rename(ByVal newName As String) As Boolean
            ' Stem and name change only after every file has moved.
            If RenameAllFilesInFolder(Path.GetDirectoryName(MyStemPath), MyName, newName) Then
                MyStemPath = Path.GetDirectoryName(MyStemPath) & Path.DirectorySeparatorChar & newName
                MyName = newName
                Return True
            Else : Return False
            End If
        End Function


        Public Overrides Sub Delete()
            ' Sends every "<stem>.*" file to the recycle bin, including files that were never
            ' recorded as extensions.
            For Each dat As FastDirectorySearch.FileData In FastDirectorySearch.FastDirectoryEnumerator.EnumerateFiles(Path.GetDirectoryName(MyStemPath), Path.GetFileName(MyStemPath) & ".*")
                My.Computer.FileSystem.DeleteFile(dat.Path, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
            Next
        End Sub

    End Class

    ''' <summary>
    ''' Implements a node for a list view that represents an entire folder (which contains trial(s) and/or sub-folders)...
    ''' </summary>
    ''' <remarks></remarks>
    Class FolderEntry
        Inherits ListViewEntry
        ''' <summary>
        ''' Starts as unknown in Initialize and changes through ENF detection or SetNodeType.
        ''' </summary>
        Dim MyType As ENodeTypes
        Dim MyFolderPath As String
        Sub New(ByVal folderPath As String, ByVal bDisplayInList As Boolean, ByRef Parent As ListViewEntry)
            Initialize(folderPath, bDisplayInList, Parent)
        End Sub
        Public Sub Initialize(ByVal folderPath As String, ByVal bDisplayInList As Boolean, ByRef Parent As ListViewEntry)

            ' ENF and PRF files count for this folder only when named "<folder name>.*" at the top
            ' level.
            MyName = Path.GetFileName(folderPath)
            MyType = ENodeTypes.EUnknownNode
            MyDisplayInList = bDisplayInList
            MyFolderPath = folderPath
            MyParentNode = Parent
            ' A re-run after the folder was typed starts again without the files found before.
            MyListOfEntryExtensions.Clear()
            Dim fds As IEnumerable(Of FileData) = FastDirectoryEnumerator.EnumerateFiles(folderPath, _
                                                                MyName & ".*", _
                                                                IO.SearchOption.TopDirectoryOnly)
            Dim ext As EFileExtensions
            For Each fd As FileData In fds
                ' A non-listed extension gives -1, which matches no Case.
                ext = Array.IndexOf(ExtensionsList, IO.Path.GetExtension(fd.Name).ToLower)
                Select Case ext
                    Case EFileExtensions.ENF
                        Dim type As ENodeTypes
                        ' FindNodeType may itself point MyENFPath at the file it inspects and read
                        ' that file.
                        type = FindNodeType(fd)
                        ' Among several ENF files, the lowest ENodeTypes value wins, and only the
                        ' file that wins is added and read.
                        If MyType = ENodeTypes.EUnknownNode OrElse type < MyType Then
                            MyType = type
                            AddExtension(fd.Path)
                        End If
                    Case EFileExtensions.PRF : AddExtension(fd.Path)
                End Select
            Next
            If MyCreatedTime = Nothing Then
                ' Used only when no ENF or earlier run supplied a creation time.
                MyCreatedTime = Directory.GetCreationTime(folderPath)
            End If
            'if the folder has no ENF, look for trial files packed together in this folder...
            'NOTE: We only do this if directed to do so by argument (bDisplayInList = FALSE if we are importing
            'a study and do not want to add trial files to the database, but just want to discover the study type)
            If MyType = ENodeTypes.EUnknownNode AndAlso bDisplayInList Then
                For Each fd As FileData In FastDirectoryEnumerator.EnumerateFiles(folderPath, "*" & ExtensionsList(EFileExtensions.ENF))
                    Dim type As ENodeTypes
                    type = FindNodeType(fd)
                    ' A loose ENF of one of these four types is adopted: files with its stem are
                    ' renamed to the folder's name, and Initialize runs again to find them. The
                    ' loop ends after the first such file whether or not the rename worked.
                    If type = ENodeTypes.EPatientClassification Or type = ENodeTypes.EPatient Or type = ENodeTypes.ESession Or type = ENodeTypes.EReport Then
                        Dim oldName As String = Path.GetFileNameWithoutExtension(fd.Name)
                        If RenameAllFilesInFolder(MyFolderPath, oldName, MyName) Then
                            'formerly containing files, e.g., a top-level ENF, now contains trials...
                            Initialize(MyFolderPath, bDisplayInList, Parent)
                        End If
                        Exit Sub 'no need to do anything more here...
                    End If
                Next

                ' Otherwise each file is tried as a trial, and constructing one reads its ENF if
                ' it is one.
                For Each fd As FileData In FastDirectoryEnumerator.EnumerateFiles(folderPath)
                    Dim trial As New TrialEntry( _
                                                                            System.IO.Path.GetFileNameWithoutExtension(fd.Name), _
                                                                            fd.Path, _
                                                                            Parent)
                    If trial IsNot Nothing Then
                        Select Case trial.GetNodeType
                            Case ENodeTypes.ETrial
                                ' The first trial makes this folder a session, and the first
                                ' report makes it a report. The ENF written by SetNodeType is then
                                ' found by stem when Initialize runs again, and the scan stops
                                ' after the first match even if saving failed.
                                If SetNodeType(ENodeTypes.ESession) Then
                                    Initialize(MyFolderPath, bDisplayInList, Parent)
                                    Exit Sub 'no need to do anything more here...
                                End If
                                Exit For
                            Case ENodeTypes.EReport
                                If SetNodeType(ENodeTypes.EReport) Then
                                    Initialize(MyFolderPath, bDisplayInList, Parent)
                                    Exit Sub 'no need to do anything more here...
                                End If
                                Exit For
                        End Select
                    End If
                Next
            End If
        End Sub

        Public Overrides Function SetNodeType(ByVal nodetype As ENodeTypes) As Boolean
            ' The type is set before saving so that SaveENF uses the new stereotype and file name.
            ' On failure the type stays changed and False is returned.
            MyType = nodetype
            Return SaveENF()
        End Function

        Private Function FindNodeTypeFromStereoTypeInENF(ByRef fd As FileData) As ENodeTypes
            Try
                ' Reading replaces this node's stored sections and ENF path with those of fd.
                MyENFPath = fd.Path
                ReadENF()
                If Not String.IsNullOrEmpty(MyStereotypeFromENF) Then
                    Select Case MyStereotypeFromENF
                        ' Several stereotype names map to one node type. An unrecognised name, no
                        ' name, or a read error gives unknown.
                        Case "PATIENT_CLASSIFICATION", "TOP_LEVEL", "PROJECT" : Return ENodeTypes.EPatientClassification
                        Case "SUBJECT", "CAPTURE_DAY" : Return ENodeTypes.EPatient
                        Case "SESSION" : Return ENodeTypes.ESession
                        Case "TRIAL" : Return ENodeTypes.ETrial
                        Case "ECLIPSEDATABASE" : Return ENodeTypes.EEclipseDatabase
                        Case "REPORT" : Return ENodeTypes.EReport
                    End Select
                End If
            Catch ex As Exception
                'no action, just return "Unknown", below...
            End Try
            Return ENodeTypes.EUnknownNode
        End Function

        Private Function FindNodeType(ByRef fd As FileData) As ENodeTypes
            ' Looks at the extension before the last one, e.g. "P1.<tag>.enf" yields "<tag>". A
            ' file with no inner extension is taken to be the database.
            Dim ext As String = Path.GetFileNameWithoutExtension(fd.Name)
            ext = Path.GetExtension(ext)
            'for now, try to determine the type of node from the extension alone
            If ext.Length > 0 Then
                ext = Path.GetExtension(ext).Substring(1) 'keep only the node e.g. "SES"
                ' Enum values are tried in declaration order, and the first one whose NodeTypes
                ' entry accepts the tag wins. Only after that does the stereotype stored in the
                ' file decide.
                For Each typeInt As Object In [Enum].GetValues(GetType(ENodeTypes))
                    If NodeTypes(typeInt).IsType(ext) Then
                        Return CType(typeInt, ENodeTypes)
                    End If
                Next
                Dim t As ENodeTypes = FindNodeTypeFromStereoTypeInENF(fd)
                If t <> ENodeTypes.EUnknownNode Then Return t
                'here, we have failed to find the type: truncate ext to get rid of the ending number
                While ext.Length > 2 AndAlso Char.IsNumber(ext(ext.Length - 1))
                    ext = ext.Substring(0, ext.Length - 1)
                End While
                ext = ext.Trim
            Else : Return ENodeTypes.EEclipseDatabase
            End If
            Return ENodeTypes.EUnknownNode
        End Function

        Public Overrides Function GetNodeType() As ENodeTypes
            Return MyType
        End Function

        Public Overrides Sub AddExtension(ByVal p As String)
            ' Invalid paths are dropped. An added ENF file becomes MyENFPath and is read straight
            ' away.
            Dim ex As New EclipseExtension(p)
            If ex.Valid Then
                MyListOfEntryExtensions.Add(ex)
                If ex.Extension = EFileExtensions.ENF Then
                    MyENFPath = p
                    ReadENF()
                End If
            End If

        End Sub

        Public Overrides Function GetPath(Optional ByVal index As Integer = -1, Optional ByVal IncludeStemInFolderPath As Boolean = False) As String
            ' An image index gives the matching file inside the folder. IncludeStemInFolderPath
            ' gives "<folder>\<name>", and the default is the folder itself.
            If index >= 0 AndAlso index < ExtensionsList.Length Then
                Return System.IO.Path.Combine(MyFolderPath, MyName & GetExtensionFromImageIndex(index).ExtensionString)
            ElseIf IncludeStemInFolderPath Then
                Return Path.Combine(MyFolderPath, MyName)
            Else : Return MyFolderPath
            End If
        End Function

        Protected Overrides Function Rename(ByVal newName As String) As Boolean
            Dim newPath As String = GetPath()
            ' The new folder is a sibling of the old one, e.g. "C:\D\P1" becomes "C:\D\P2".
            newPath = System.IO.Path.GetDirectoryName(newPath) & IO.Path.DirectorySeparatorChar & newName
            Try
                Directory.Move(MyFolderPath, newPath)
                MyFolderPath = newPath
            Catch ex As Exception
                MsgBox(ex.Message)
                Return False
            End Try
            ' The files inside are renamed from the old name after the folder has moved. If that
            ' step fails, the folder keeps its new path but MyName keeps the old name.
            If RenameAllFilesInFolder(MyFolderPath, MyName, newName) Then
                MyName = newName
                Return True
            Else : Return False
            End If
        End Function

        Public Overrides Sub Delete()
            ' Sends the whole folder, and every file in it, to the recycle bin.
            My.Computer.FileSystem.DeleteDirectory( _
            GetPath, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
        End Sub

    End Class
End Module
