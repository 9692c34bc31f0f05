' Holds the browser's shared state: the search and quick-view scheme lists, the current schemes,
' navigation history and the list of current nodes, along with lookup tables indexed by file
' extension or node type. Helpers turn the current search scheme into HTML for a WebBrowser and
' wire its links to a click handler. Other helpers map a clicked link back to its scheme entry
' through the numeric ID stored in its href. AddFolderEntry and AddFileEntry maintain
' AsmCurrentNodes, and files that share a folder and base name are gathered into one entry. The
' arrays indexed by EFileExtensions and the StereoTypeStrings array indexed by ENodeTypes must
' keep the same order as their enums.
Imports GlobalUtilities.Schemes

Module Globals

#Region "Assembly level variables"
#Region "Dates"
#End Region
    Friend AsmTimer As ClockTimer

    'DECLARE ASSEMBLY VARIABLES
#Region "Search SchemeList Variable"
    Friend AsmSearchSchemes As New SchemeList
    Friend AsmQuickViewSchemes As New SchemeList
    ''' <summary>
    ''' ClearSelection and GetSelectedSchemeEntry do nothing when this is Nothing, and
    ''' GetHTMLForTextBrowser then writes only the empty HTML shell.
    ''' </summary>
    Friend AsmCurrentSearchScheme As SearchScheme = Nothing
    Friend AsmCurrentQuickViewScheme As QuickViewScheme = Nothing
#End Region

#Region "Variables used in file search"
    Friend AsmHostApplicationName As String = "" 'The application that is launching this dll
    Friend AsmCurrentFolder As String = "" 'The current folder being displayed
    Friend AsmInitialFolder As String = "C:\" 'The initial folder
    Friend AsmSearchedItemCount As Integer = 0 'This count is 'the number of files found so far
    Friend AsmSearchItemTotal As Integer = 0 'Count of possible items that are being looked for
    Friend AsmNextID As Integer = 0

    Friend Const HTML_START As String = "<html><body>"
    Friend Const HTML_END As String = "</body></html>"
    Friend Const STYLE As String = "<span style="
    ''' <summary>
    ''' The opening quote is part of the constant, so GetClickedSearchItem can add its length to
    ''' land on the first character of the ID.
    ''' </summary>
    Friend Const HREF As String = "href="""
    Friend Const HLINK_END As String = "</a>"
    Friend Const SPACE As String = " "
    Friend Const STYLE_END As String = "</span>"

    Friend Const STYLE_ReturnType As String = "<span style='color:darkred;font-size:16;font-weight:bold'>"
    Friend Const STYLE_AndOr As String = "<span style='color:red;font-size:16'>"
    Friend Const STYLE_Brackets As String = "<span style='color:black;font-size:32'>"
    Friend Const STYLE_Time As String = "<span style='color:green;font-size:16'>"
    Friend Const STYLE_Variable As String = "<span style='color:blue;font-size:16'>"
    Friend Const STYLE_Value As String = "<span style='color:black;font-weight:bold;font-size:16'>"
    Friend Const STYLE_Selected As String = "<span style='background:yellow;mso-highlight:yellow'>"
#End Region

#End Region

#Region "Eclipse related stuff"
#Region "Enums"
    Public Enum EFileExtensions
        X2D = 0
        X1D = 1
        C3D = 2
        VAD = 3
        TVD = 4
        AVI = 5
        VSK = 6
        MP = 7
        MKR = 8
        ENF = 9
        PRF = 10
    End Enum
    Class StringENFEntry
        Public MyString As String

        Public Sub New()
            MyString = ""
        End Sub
    End Class
    Class FPENFEntry
        Public MyString As String

        Public Sub New(ByVal s As String)
            Me.MyString = s
        End Sub
    End Class

    Public Enum ENodeTypes
        EEclipseDatabase
        EPatientClassification
        EPatient
        ESession
        EReport
        ETrial 'eclipse
        ESubject 'VSK
        EMarkerFile 'MP
        EUnknownNode
    End Enum
    Friend Enum ESearchItemFormat
        WholeItemLink
        ValueLink
        SelectedItem
        None
    End Enum
    ''' <summary>
    ''' Records, for each Mark, a description and the milliseconds elapsed since construction, kept
    ''' in two parallel lists. The times are cumulative rather than gaps between marks: marks taken
    ''' 10 ms and 25 ms after construction show 10ms and 25ms.
    ''' </summary>
    Class ClockTimer
        Private MyRefTime As DateTime
        Private MyDesc As List(Of String)
        Private MyTimes As List(Of Double)

        Public Sub New()
            MyDesc = New List(Of String)
            MyTimes = New List(Of Double)
            MyRefTime = DateTime.Now
        End Sub
        Public Sub Mark(ByVal desc As String)
            MyDesc.Add(desc)
            MyTimes.Add((DateTime.Now - MyRefTime).TotalMilliseconds)
        End Sub
        Public Sub ShowResults()
            Dim res As String = ""
            For i = 0 To MyTimes.Count - 1
                res &= MyDesc(i) & ": " & MyTimes(i).ToString() & "ms" & vbNewLine
            Next
            MessageBox.Show(res)
        End Sub
    End Class

#End Region

    Structure QDouble
        Friend Value As Double
        Friend Valid As Boolean
    End Structure

#Region "Assembly Constants"
    Friend EclipseTypeColours As Color(,) = New Color(8, 2) _
        {{Color.FromArgb(255, 255, 255), Color.FromArgb(192, 192, 192), Color.FromArgb(128, 128, 128)} _
        , {Color.FromArgb(192, 255, 192), Color.FromArgb(128, 192, 128), Color.FromArgb(0, 128, 0)} _
        , {Color.FromArgb(255, 255, 128), Color.FromArgb(192, 192, 0), Color.FromArgb(128, 128, 0)} _
        , {Color.FromArgb(224, 224, 224), Color.FromArgb(128, 128, 128), Color.FromArgb(64, 64, 64)} _
        , {Color.FromArgb(0, 0, 0), Color.FromArgb(0, 0, 0), Color.FromArgb(0, 0, 0)} _
        , {Color.FromArgb(0, 0, 0), Color.FromArgb(0, 0, 0), Color.FromArgb(0, 0, 0)} _
        , {Color.FromArgb(0, 0, 0), Color.FromArgb(0, 0, 0), Color.FromArgb(0, 0, 0)} _
        , {Color.FromArgb(0, 0, 0), Color.FromArgb(0, 0, 0), Color.FromArgb(0, 0, 0)} _
        , {Color.FromArgb(255, 192, 192), Color.FromArgb(192, 128, 128), Color.FromArgb(128, 0, 0)} _
        }
    Friend Const ValnebexXMLFileName As String = "Valnebex.XML"
    Friend AsmReadFusionXMLFile As Boolean = True
    Friend AsmFusionXMLFilePath As String = String.Empty
    Friend AsmFoundFusionDatabase As Boolean = False

    Friend Const PolygonHostAppName As String = "Polygon"
    Friend Const NexusHostAppName As String = "NEXUS"
    Friend Const proCalcHostAppName As String = "proCalc"

    Friend Const ST_Unknown As String = "UNKNOWN"
    Friend Const ST_Trial As String = "TRIAL"
    Friend Const ST_Session As String = "SESSION"
    Friend Const ST_Patient As String = "SUBJECT"
    Friend Const ST_CaptureDay As String = "CAPTURE_DAY"
    Friend Const ST_PatientClassification As String = "PATIENT_CLASSIFICATION"
    Friend Const ST_TopLevel As String = "TOP_LEVEL"
    Friend Const ST_Project As String = "PROJECT"
    Friend Const ST_Report As String = "REPORT"
    Friend Const ST_Subject As String = "SUBJECTFILE"
    Friend Const ST_MarkerFile As String = "MARKERFILE"
    Friend Const ST_EclipseDB As String = "ECLIPSEDATABASE"
    Friend Const ST_All As String = "ALL"

    Friend Const FIELD_SEP_CHAR As String = ";"
    Friend Const DefaultString As String = "Default"
    Friend Const PrefsExtension As String = ".EclipsePreferences"
    Friend Const InvalidSubjectMeasurementValue As Double = Double.PositiveInfinity

    Friend Const MenuItemPreferences As String = "Manage Databases..."
    Friend Const MenuItemAbout As String = "About..."
    Friend Const PreferencesString As String = "Preferences"

    Friend AsmListOfKeysThatCanHaveSubjectName As String() = _
    New String() {"SUBJECT_MEASUREMENTS"}

#End Region

    Friend AsmActiveNode As ListViewEntryModule.ListViewEntry
    Friend AsmCurrentNodes As New List(Of ListViewEntryModule.ListViewEntry)
    Friend AsmGoBackHistory As New List(Of String)
    Friend AsmGoForwardsHistory As New List(Of String)

    Friend FileDescList As String() = New String() {"Raw camera data", "Raw analog data", "Processed data", _
        "Raw analog data", "Raw camera data", "Video file", "Subject file", "Model parameters", "Marker file", _
        "Eclipse file", "Polygon report file"}
    ''' <summary>
    ''' Lower-case entries that line up with EFileExtensions. AddFileEntry lower-cases the incoming
    ''' extension before matching, so ".C3D" is accepted as ".c3d".
    ''' </summary>
    Friend ExtensionsList As String() = New String() {".x2d", ".x1d", ".c3d", ".vad", ".tvd", ".avi", ".vsk", _
        ".mp", ".mkr", ".enf", ".prf"}
    Friend ContextStrings As String() = New String() {"Left", "Right", ""}
    Friend ContextColours As Color() = New Color() {Color.LightPink, Color.LightGreen, Color.LightBlue}
    Friend InvalidColour As Color = Color.LightGray
    Friend SubjectExtensionList As String() = New String() {".mp", ".vsk"}
    Friend TrialExtensionList As String() = New String() {".c3d", ".x2d", ".x1d", ".vad", ".tvd"}
    Friend MapToImageList As Integer() = New Integer() {2, 1, 3, 1, 2, 0, 5, 5, 5, -1, 4}
    Friend FileSymbolOffsetMap As Integer() = New Integer() {0, 12, 24, 36, 48, 60, 48, 60, 72, 84}
    Friend StereoTypeStrings As String() = New String() {ST_EclipseDB, ST_PatientClassification, ST_Patient, _
        ST_Session, ST_Report, ST_Trial, ST_Subject, ST_MarkerFile, ST_Unknown}
    Friend SearchOrder As String() = New String() {ST_PatientClassification, ST_Patient, ST_Session, ST_Subject, _
        ST_Trial, ST_All}
    Friend SearchDisplayNodeTypes As ENodeTypes() = New ENodeTypes() {ENodeTypes.EPatientClassification, _
        ENodeTypes.EPatient, ENodeTypes.ESession, ENodeTypes.ETrial, ENodeTypes.ESubject} 'What node types are we going to display when we run a search
    ''' <summary>
    ''' Links .enf to a trial and .prf to a report. The enum's own member for .enf is not ETrial, so
    ''' the two orderings are not interchangeable.
    ''' </summary>
    Friend ExtensionsToTypeMap As ENodeTypes() = New ENodeTypes() {ENodeTypes.ETrial, ENodeTypes.ETrial, _
        ENodeTypes.ETrial, ENodeTypes.ETrial, ENodeTypes.ETrial, ENodeTypes.ETrial, ENodeTypes.ESubject, _
        ENodeTypes.ESubject, ENodeTypes.EMarkerFile, ENodeTypes.ETrial, ENodeTypes.EReport} 'What nodes do the extensions represent

    Private MyLVEHashTable As New Hashtable

    'DECLARE ASSEMBLY FUNCTIONS
    'Try and get a 'unique' LVE
    Friend Function GetNextID() As Integer
        ' A Static local keeps its value between calls, so the first call returns 1 and each later
        ' call returns one more. It is separate from AsmNextID, which it never reads or updates.
        Static MyNextID As Integer = 0
        MyNextID += 1
        Return MyNextID
    End Function
    ''' <summary>
    ''' Returns True when the shorter string is a prefix of the longer one, e.g. "Walk" and
    ''' "Walk01". Strings of equal length must match exactly, and an empty string matches any
    ''' string.
    ''' </summary>
    Friend Function SubstringsEqual(ByVal str1 As String, ByVal str2 As String) As Boolean
        Dim strShort As String
        Dim strLong As String
        If str1.Length > str2.Length Then
            strLong = str1
            strShort = str2
        Else
            strLong = str2
            strShort = str1
        End If
        Return strLong.Substring(0, strShort.Length) = strShort
    End Function

    ''' <summary>
    ''' Only tests whether subString begins mainString, not containment anywhere: ("Walk01", "Walk")
    ''' gives True while ("Walk01", "alk") gives False.
    ''' </summary>
    Friend Function IsSubstring(ByRef mainString As String, ByRef subString As String)
        If mainString.Length < subString.Length Then Return False
        Dim str1 As String = mainString.Substring(0, subString.Length)
        Return str1 = subString
    End Function

    ''' <summary>
    ''' True when p is folder itself or lies below it; a sibling whose name only starts with the
    ''' folder's name, such as S10 beside S1, is not in it.
    ''' </summary>
    Friend Function IsInFolder(ByVal p As String, ByVal folder As String) As Boolean
        ' Adding the separator to both sides makes an exact match and a path below the folder
        ' pass, while a sibling with a longer name fails. The comparison is case-sensitive, so
        ' differently cased spellings of one path do not match.
        Return (p & IO.Path.DirectorySeparatorChar).StartsWith(folder & IO.Path.DirectorySeparatorChar)
    End Function

    ''' <summary>
    ''' Raises a name's trailing number by one, keeping its count of digits: "Walk09" gives "Walk10"
    ''' and "99" gives "100". A name without trailing digits comes back unchanged.
    ''' </summary>
    Friend Function IncrementTrailingNumber(ByVal name As String) As String
        ' Scans back over trailing digits; idx ends on the last non-digit, or at -1 when the whole
        ' name is digits.
        Dim idx As Integer = name.Length - 1
        While idx >= 0 AndAlso Char.IsDigit(name(idx))
            idx -= 1
        End While
        If idx = name.Length - 1 Then Return name
        ' Decimal holds digit runs far longer than a Long can. The format string of zeros pads the
        ' result back to the original digit count: "T007" gives idx 0, format "000" and "T008".
        Dim number As Decimal = Convert.ToDecimal(name.Substring(idx + 1))
        Return name.Substring(0, idx + 1) & (number + 1).ToString(New String("0"c, name.Length - idx - 1))
    End Function

    ''' <summary>
    ''' Method to get patient string given the first name, last name and dob.
    ''' </summary>
    ''' <param name="fn">The patient's first name</param>
    ''' <param name="ln">The patient's last name</param>
    ''' <param name="dob">The patient's DOB</param>
    ''' <returns>The patient string</returns>
    Friend Function GetPatientNameString(ByRef fn As String, ByRef ln As String, ByRef dob As Date) As String
        ' Yields "last, first (yyyy-MM-dd)" with month and day zero-padded, for example a birth
        ' date of 7 March 1980 becomes "(1980-03-07)".
        Return ln & ", " & fn & " (" & dob.Year.ToString & "-" & dob.Month.ToString("D2") & "-" & dob.Day.ToString("D2") & ")"
    End Function

    ''' <summary>
    ''' Method to get the current string for the 'Today's session' button
    ''' </summary>
    ''' <returns>the current session name (defined as today's date)</returns>
    Friend Function GetSessionNameString() As String
        ' Uses the same yyyy-MM-dd shape as the date part of the patient string.
        Return DateTime.Now.Year.ToString & "-" & DateTime.Now.Month.ToString("D2") & "-" _
                & DateTime.Now.Day.ToString("D2")
    End Function

    ''' <summary>
    ''' Method to get the 'Type' given the the 'StereoType 'string
    ''' </summary>
    ''' <param name="Stereotype">The stereotype to find the 'Type' of.</param>
    ''' <returns>The type represented by the stereotype.</returns>
    Friend Function GetTypeFromStereotype(ByRef Stereotype As String) As ENodeTypes
        Dim index As Integer
        ' The position found in StereoTypeStrings is cast straight to ENodeTypes, so "SESSION" at
        ' index 3 gives ESession. The match is exact and case-sensitive, and any other text gives
        ' EUnknownNode.
        index = Array.IndexOf(StereoTypeStrings, Stereotype)
        If index >= 0 Then Return CType(index, ENodeTypes)
        Return ENodeTypes.EUnknownNode
    End Function

    ''' <summary>
    ''' Entries are keyed by path, and a path that is not present is ignored.
    ''' </summary>
    Friend Sub RemoveEntryFromCache(ByRef p As String)
        If MyLVEHashTable.ContainsKey(p) Then
            MyLVEHashTable.Remove(p)
        End If
    End Sub

    Friend Function AddFolderEntry(ByRef p As String, ByVal bDisplayInList As Boolean, ByRef Parent As ListViewEntryModule.ListViewEntry) As ListViewEntryModule.ListViewEntry
        Try
            Dim lve As New ListViewEntryModule.FolderEntry(p, bDisplayInList, Parent)

            ' Removes at most one node that has the same Name and is displayed, so re-adding a
            ' shown folder replaces it instead of duplicating it; hidden nodes with that name
            ' stay. Leaving the loop right after Remove is needed because a For Each over a List
            ' throws once the list has changed.
            For Each e As ListViewEntryModule.ListViewEntry In AsmCurrentNodes
                If e.Name = lve.Name AndAlso e.DisplayInList = True Then
                    AsmCurrentNodes.Remove(e)
                    Exit For
                End If
            Next
            AsmCurrentNodes.Add(lve)
            Return lve
        Catch ex As Exception
            ' Any failure, including one inside the FolderEntry constructor, returns Nothing and
            ' leaves AsmCurrentNodes unchanged.
            Return Nothing
        End Try
    End Function


    Friend Sub SetHTMLDocAndLinks(ByRef TextBrowser As WebBrowser, ByRef evHandler As HtmlElementEventHandler, _
        ByVal format As ESearchItemFormat)
        ' Without a loaded document there is nothing to write into, so the call is skipped.
        If TextBrowser.Document Is Nothing Then Exit Sub
        TextBrowser.Document.OpenNew(True)
        ' Handlers are attached only after Write, because the links exist only once the new HTML
        ' is in the document. OpenNew(True) discards the previous content.
        TextBrowser.Document.Write(GetHTMLForTextBrowser(format))
        Dim elem As HtmlElement
        For Each elem In TextBrowser.Document.Links
            AddHandler elem.Click, evHandler
        Next
    End Sub

    Friend Sub ClearSelection()
        If AsmCurrentSearchScheme Is Nothing Then Exit Sub
        ' Each item in MySearchSchemeEntries heads a chain linked through MyNextSchemeEntry, and
        ' every chain is walked to its end.
        For Each sc As SearchSchemeEntry In AsmCurrentSearchScheme.MySearchSchemeEntries
            Dim s1 As SearchSchemeEntry = sc
            While s1 IsNot Nothing
                s1.Selected = False
                s1 = s1.MyNextSchemeEntry
            End While
        Next
    End Sub

    Friend Function GetSelectedSchemeEntry() As SearchSchemeEntry
        If AsmCurrentSearchScheme Is Nothing Then Return Nothing
        ' Returns the first selected entry found, going group by group and then along each chain.
        For Each sc As SearchSchemeEntry In AsmCurrentSearchScheme.MySearchSchemeEntries
            Dim s1 As SearchSchemeEntry = sc
            While s1 IsNot Nothing
                If s1.Selected Then
                    Return s1
                End If
                s1 = s1.MyNextSchemeEntry
            End While
        Next
        Return Nothing
    End Function

    Friend Function GetClickedSearchItem(ByRef elem As HtmlElement) As SearchSchemeEntry
        ' Matches the anchors GetHTMLForTextBrowser writes. For <a href="12">, intstart is 3, the
        ' ID starts at 3+6=9, the closing quote is at 11, and the 2-character ID "12" is parsed. A
        ' non-numeric ID makes Int32.Parse throw to the caller.
        Dim intstart As Integer = elem.OuterHtml.IndexOf(Globals.HREF)
        ' The element's markup starts with "<", so href can never sit at index 0, and a missing
        ' href gives -1; both fail this test.
        If intstart > 0 Then
            Dim intend As Integer = elem.OuterHtml.IndexOf(""""c, intstart + Globals.HREF.Length)
            Dim indexID As Integer = _
                Int32.Parse(elem.OuterHtml.Substring(intstart + Globals.HREF.Length, intend - intstart - Globals.HREF.Length))
            If indexID >= 0 Then
                For Each sc As SearchSchemeEntry In AsmCurrentSearchScheme.MySearchSchemeEntries
                    Dim s1 As SearchSchemeEntry = sc
                    While s1 IsNot Nothing
                        If s1.ID = indexID Then Return s1
                        s1 = s1.MyNextSchemeEntry
                    End While
                Next
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Builds the scheme as readable HTML: a return type label, then bracketed groups, one per
    ''' chain. The connector printed before an entry comes from that entry's own GetAndOrString, not
    ''' from the entry before it. For groups A then B, and C, the output reads "(A [B's word] B)
    ''' [C's word] (C)".
    ''' </summary>
    Friend Function GetHTMLForTextBrowser(ByVal format As ESearchItemFormat) As String
        Dim ret As String = Globals.HTML_START
        Dim needAND As Boolean = False
        Dim needOR As Boolean = False
        If AsmCurrentSearchScheme IsNot Nothing Then
            ' Shows the preference node type whose StereoType equals the scheme's return type.
            ret &= "Return type: " & STYLE_ReturnType & Preferences.NodeTypes.Find(Function(item As Preferences.EclipseNodeType) _
                                        item.StereoType = AsmCurrentSearchScheme.MyReturnType).ToString() & STYLE_END & _
                  ". Search criteria: "
            If AsmCurrentSearchScheme.MySearchSchemeEntries.Count = 0 Then
                ret &= STYLE_AndOr & "NONE - search will return all nodes." & STYLE_END
            Else
                For Each sc As SearchSchemeEntry In AsmCurrentSearchScheme.MySearchSchemeEntries
                    Dim s1 As SearchSchemeEntry = sc
                    If needOR Then
                        ret &= STYLE_AndOr & SPACE & s1.GetAndOrString & SPACE & STYLE_END
                    Else
                        needOR = True
                    End If
                    ' Reset for each group, so no connector is printed before a group's first
                    ' entry.
                    needAND = False
                    ret &= STYLE_Brackets & "(" & STYLE_END
                    While s1 IsNot Nothing

                        If needAND Then
                            ret &= STYLE_AndOr & SPACE & s1.GetAndOrString & SPACE & STYLE_END
                        Else
                            needAND = True
                        End If
                        ' A selected entry is highlighted and never turned into a link, so it
                        ' cannot be clicked again.
                        If s1.Selected Then
                            ret &= Globals.STYLE_Selected
                            ret &= s1.GetHTML(ESearchItemFormat.SelectedItem)
                            ret &= STYLE_END
                        Else
                            ' WholeItemLink wraps the whole entry in one anchor that carries its
                            ' ID for GetClickedSearchItem. Any other format leaves the entry to
                            ' render its own value link.
                            If format = ESearchItemFormat.WholeItemLink Then
                                ret &= "<a href=""" & s1.ID.ToString() & """>"
                                ret &= s1.GetHTML(ESearchItemFormat.None)
                                ret &= Globals.HLINK_END
                            Else
                                ret &= s1.GetHTML(ESearchItemFormat.ValueLink)
                            End If
                        End If
                        s1 = s1.MyNextSchemeEntry
                    End While
                    ret &= STYLE_Brackets & ")" & STYLE_END
                Next
            End If
        End If
        ret &= Globals.HTML_END
        Return ret
    End Function

    Friend Function AddFileEntry(ByRef p As String, ByRef Parent As ListViewEntryModule.ListViewEntry) As ListViewEntryModule.ListViewEntry
        Dim ext As String = System.IO.Path.GetExtension(p).ToLower()
        Dim dirName As String = System.IO.Path.GetDirectoryName(p)
        'Check if this file needs adding
        If Not ExtensionsList.Contains(ext) Then Return Nothing

        'strip any known extension from the filename
        Dim filename As String = System.IO.Path.GetFileNameWithoutExtension(p)
        Dim potOldExt As String = ""
        ' Strips every further dot suffix and keeps the last one removed, without its dot, in
        ' potOldExt. For "a.b.c.enf", filename goes to "a.b", then to "a", and potOldExt ends as
        ' "b".
        While Not String.IsNullOrEmpty(System.IO.Path.GetExtension(filename))
            potOldExt = System.IO.Path.GetExtension(filename)
            If potOldExt(0) = "."c Then potOldExt = potOldExt.Substring(1)
            filename = System.IO.Path.GetFileNameWithoutExtension(filename)
        End While

        'If we are getting an enf file, check that is of the correct type.
        If ext = ExtensionsList(EFileExtensions.ENF) AndAlso Not Preferences.NodeTypes(ENodeTypes.ETrial).IsType(potOldExt) Then _
            Return Nothing

        ' A file whose folder and stripped base name equal an existing report, trial, subject or
        ' marker node's path is added to that node with AddExtension. So Walk01.c3d and Walk01.x2d
        ' end up as one entry. The path comparison is case-sensitive.
        For Each lve As ListViewEntryModule.ListViewEntry In AsmCurrentNodes
            If (lve.GetPath(-1, False) = IO.Path.Combine(dirName, filename)) Then
                Select Case lve.GetNodeType
                    Case ENodeTypes.EReport, ENodeTypes.ETrial, ENodeTypes.ESubject, ENodeTypes.EMarkerFile
                        lve.AddExtension(p)
                        Return lve
                End Select
            End If
        Next

        ' Every new file node is a TrialEntry, whatever its extension.
        Dim newLVE As New ListViewEntryModule.TrialEntry(filename, p, Parent)
        AsmCurrentNodes.Add(newLVE)
        Return newLVE

    End Function

#End Region

End Module
