' Keeps the browser's saved settings and the state they load into. The registered databases, the
' startup database and the current folder are saved to an XML file in the public documents folder.
' Column layouts, node-type names and C3D version labels are saved per scheme to
' "<scheme>.EclipsePreferences" files, and a few values are kept in the registry.
' InitializeGlobalSettings rebuilds NodeTypes and the database list. Setting
' EclipseDatabase.Scheme reloads the module-wide layout from that scheme's file, and
' SaveColumnLayout and SaveGlobalSettings write the state back. Option Strict Off lets untyped
' registry and enum results be assigned straight to typed members.
Option Strict Off
Imports EclipseBrowser.Globals
Imports System.IO
Imports GlobalUtilities

Module Preferences

    Friend Const RegisteredEclipseDatabasesFilename As String = "RegisteredEclipseDatabases.xml"
    Friend Const DefaultPrefsFilename As String = "EclipsePreferences.xml"

    ''' <summary>
    ''' Registry key that holds the column definitions and their fixed values read by
    ''' Column.FromRegistry and ColumnValue.FromRegistry.
    ''' </summary>
    Friend Const REG_LOCATION As String = "HKEY_CURRENT_USER\Software\dornevo\ProEclipse"
    ''' <summary>
    ''' Registry key that holds the older list of database paths, read only when the global settings
    ''' XML yields no root.
    ''' </summary>
    Friend Const REG_VALNEBEX_LOCATION As String = "HKEY_CURRENT_USER\Software\Valnebex\Eclipse\Preferences"
    Friend Const REG_NOTIFY_LOCATION As String = "HKEY_CURRENT_USER\Software\DorneVo\ProEclipse"

    Friend Const REG_EVENT_HIVE As String = "HKEY_CURRENT_USER"
    Friend Const REG_EVENT_KEYPATH As String = "Software\dornevo\ProEclipse"

    Private Const MyLastSearchSchemeUsed As String = "LastSearchScheme"
    Private Const MyLastQuickViewSchemeUsed As String = "LastQuickViewScheme"
    Private Const REG_VALNEBEX_SEARCH_LOCATION As String = "HKEY_CURRENT_USER\Software\Valnebex\Eclipse\Search Settings"

    ''' <summary>
    ''' Name of the search scheme used last, kept in the registry; the getter falls back to an empty
    ''' string when the value is not stored.
    ''' </summary>
    Friend Property LastSearchSchemeUsed() As String
        Get
            Return My.Computer.Registry.GetValue(REG_VALNEBEX_SEARCH_LOCATION, MyLastSearchSchemeUsed, "")
        End Get
        Set(value As String)
            My.Computer.Registry.SetValue(REG_VALNEBEX_SEARCH_LOCATION, MyLastSearchSchemeUsed, value)
        End Set
    End Property

    Friend Property LastQuickViewSchemeUsed() As String
        Get
            Return My.Computer.Registry.GetValue(REG_VALNEBEX_SEARCH_LOCATION, MyLastQuickViewSchemeUsed, "")
        End Get
        Set(value As String)
            My.Computer.Registry.SetValue(REG_VALNEBEX_SEARCH_LOCATION, MyLastQuickViewSchemeUsed, value)
        End Set
    End Property

    ''' <summary>
    ''' Returns the first registered database, in list order (most recently opened first after
    ''' Sort), whose ENF path matches the path of a current database-type node. The match ignores
    ''' case. Returns Nothing when no current node is a database or none is registered.
    ''' </summary>
    Friend Function GetCurrentDatabase() As EclipseDatabase
        For Each db In RegisteredEclipseDatabases
            For Each node In AsmCurrentNodes
                If node.GetNodeType = ENodeTypes.EEclipseDatabase Then
                    If node.GetENFPath.ToLower = db.ENFPath.ToLower Then
                        Return db
                    End If
                End If
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Registry value names are this prefix plus an index, e.g. "Eclipse Node Path 0", "Eclipse
    ''' Node Path 1", and so on.
    ''' </summary>
    Friend Const EclipseNodePathKey As String = "Eclipse Node Path "

    Friend Const PGReportToOpenKey As String = "OpenPolygonReport"
    Friend Const NexusTrialToOpenKey As String = "OpenNexusTrial"
    Friend Const LaunchPGThenOpenReportKey As String = "OpenPGReportAfterLaunch"
    Friend Const LaunchNexusThenOpenTrialKey As String = "OpenNexusTrialAfterLaunch"

    Friend Const StartupDatabaseKey As String = "StartEclipseWithDatabase"
    Friend Const FusionXMLFileFolderKey As String = "FusionXMLFileFolder"

    Public Function GetProgramDataFolder() As String
        ' e.g. CommonApplicationData\Valnebex\Eclipse.
        Dim sPath As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        sPath = Path.Combine(sPath, "Valnebex")
        sPath = Path.Combine(sPath, "Eclipse")
        Return sPath
    End Function

    ''' <summary>
    ''' Writes the startup path, the fusion folder, the current folder and every registered database
    ''' to the global settings file. Sort runs before the time stamps below are set, so elements are
    ''' written in the order given by their earlier times. A failed save does not reach the caller.
    ''' </summary>
    Public Sub SaveGlobalSettings()
        RegisteredEclipseDatabases.Sort()
        Dim xs As New XElement(<EclipseGlobalSettings Startup=<%= If(StartupDatabase IsNot Nothing, StartupDatabase.ENFPath, "") %> FusionFile=<%= FusionXMLFileFolder %> CurrentFolder=<%= AsmCurrentFolder %>/>)
        For Each db In RegisteredEclipseDatabases
            ' Every database whose folder holds the current folder is stamped now, before
            ' WriteXML, so the new time is what gets saved.
            If IsInFolder(AsmCurrentFolder, db.Folder) Then
                db.SetTimeStamp()
            End If
            xs.Add(db.WriteXML)
        Next
        Try
            xs.Save(Path.Combine(Utils.GetPublicDocumentsFolder(True), RegisteredEclipseDatabasesFilename))
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Chosen during InitializeGlobalSettings from the Startup attribute, and written back as an
    ''' empty string when Nothing.
    ''' </summary>
    Friend StartupDatabase As EclipseDatabase = Nothing
    ''' <summary>
    ''' Left unchanged by InitializeGlobalSettings when neither candidate adapter file exists.
    ''' </summary>
    Friend ReportPolygonReportToFusionPath As String = ""
    Friend FusionXMLFileFolder As String = String.Empty

    ''' <summary>
    ''' The four strike arrays run in parallel and are indexed the same way, so index 2 is
    ''' "Left"/LightPink/"ECL_FPL"/"Left valid". LeftStrikeIndex and RightStrikeIndex rely on that
    ''' order.
    ''' </summary>
    Friend ForceplateStrikeStrings As String() = {"Auto", "Invalid", "Left", "Right"}
    Friend ForceplateStrikeColours As Color() = {Color.White, Color.Gray, Color.LightPink, Color.LightGreen}
    Friend ForceplateStrikeCodes As String() = {"ECL_FPA", "ECL_FPI", "ECL_FPL", "ECL_FPR"}
    Friend ForceplateStrikeDesc As String() = {"Automatic", "Not valid", "Left valid", "Right valid"}

    Friend Const LeftStrikeIndex As Integer = 2
    Friend Const RightStrikeIndex As Integer = 3

    ''' <summary>
    ''' Names one node stereotype and the list of user-visible type strings for it. Entry 0 is the
    ''' default display name, and every entry counts as a prefix match in IsType.
    ''' </summary>
    Friend Class EclipseNodeType

        Private MyStereoType As String
        Public MyNodeTypeStrings() As String

        Public Overrides Function ToString() As String
            Return GetDefaultTypeString()
        End Function

        ReadOnly Property StereoType() As String
            Get
                Return MyStereoType
            End Get
        End Property

        ''' <summary>
        ''' Splits on commas without trimming, so "Patient,Subject" gives {"Patient", "Subject"}.
        ''' </summary>
        Public Sub New(ByVal stereoTypeName As String, ByRef defaultTypeStrings As String)
            MyStereoType = stereoTypeName
            MyNodeTypeStrings = defaultTypeStrings.Split(CChar(","))
        End Sub

        ''' <summary>
        ''' Overrides the type strings only when exactly one NodeType element carries this
        ''' stereotype. A missing TYPESTRINGS attribute makes SetTypeStrings throw, and that
        ''' exception is swallowed, so the defaults stay.
        ''' </summary>
        Public Sub ReadXML(ByRef xe As XElement)
            Dim p = From type In xe.<NodeType> Where type.@STEREOTYPE = MyStereoType Select type
            If p.Count = 1 Then
                Try
                    Me.SetTypeStrings(p(0).@TYPESTRINGS)
                Catch ex As Exception
                End Try
            End If
        End Sub

        Public Function WriteXML() As XElement
            Return New XElement(<NodeType STEREOTYPE=<%= MyStereoType %> TYPESTRINGS=<%= GetAllTypeStrings() %>/>)
        End Function

        ''' <summary>
        ''' Case-sensitive prefix test against each string. For example, "Trial 03" matches "Trial",
        ''' but "trial 03" and "Tri" do not.
        ''' </summary>
        Public Function IsType(ByVal type As String) As Boolean
            Dim ExpectedType As String
            For Each ExpectedType In MyNodeTypeStrings
                If ExpectedType.Length <= type.Length Then
                    If type.Substring(0, ExpectedType.Length) = ExpectedType Then
                        Return True
                    End If
                End If
            Next
            Return False
        End Function

        Public Function IsStereoType(ByVal otherStereoType As String) As Boolean
            Return MyStereoType = otherStereoType
        End Function

        ''' <summary>
        ''' Moves s to the front and shifts the entries before it down by one. For example,
        ''' {"A","B","C"} with "C" gives {"C","A","B"}. When s is already first (index 0) or absent
        ''' (-1), nothing changes.
        ''' </summary>
        Public Sub SetDefaultTypeString(ByVal s As String)
            Dim index As Integer = Array.IndexOf(Of String)(Me.MyNodeTypeStrings, s)
            If index >= 1 Then
                Dim newMyNodeTypeStrings(Me.MyNodeTypeStrings.Length - 1) As String
                newMyNodeTypeStrings(0) = Me.MyNodeTypeStrings(index)
                Dim i As Integer
                For i = 1 To Me.MyNodeTypeStrings.Length - 1
                    If i <= index Then
                        newMyNodeTypeStrings(i) = Me.MyNodeTypeStrings(i - 1)
                    Else
                        newMyNodeTypeStrings(i) = Me.MyNodeTypeStrings(i)
                    End If
                Next
                Me.MyNodeTypeStrings = newMyNodeTypeStrings
            End If
        End Sub

        Public Function GetDefaultTypeString() As String
            Return MyNodeTypeStrings(0)
        End Function

        Public Function GetAllTypeStrings() As String
            Return String.Join(",", MyNodeTypeStrings)
        End Function

        ''' <summary>
        ''' Replaces the whole list with the trimmed, non-empty comma-separated entries.
        ''' </summary>
        Public Sub SetTypeStrings(ByVal commaSeparatedString As String)
            ' Input with no non-blank entry keeps the current strings, so the type keeps a
            ' default name.
            If commaSeparatedString.Replace(",", "").Trim() = "" Then Return
            MyNodeTypeStrings = commaSeparatedString.Split(CChar(","))
            For i As Integer = 0 To MyNodeTypeStrings.Length - 1
                MyNodeTypeStrings(i) = MyNodeTypeStrings(i).Trim()
            Next
            ' Walks backwards so removing an empty entry and shifting the rest left never skips
            ' the entry that moves into slot i. Example: "Trial, ,Take" becomes {"Trial", "Take"}.
            For i As Integer = MyNodeTypeStrings.Length - 1 To 0 Step -1
                If String.IsNullOrEmpty(MyNodeTypeStrings(i)) Then
                    For j As Integer = i + 1 To MyNodeTypeStrings.Length - 1
                        MyNodeTypeStrings(j - 1) = MyNodeTypeStrings(j)
                    Next
                    Array.Resize(MyNodeTypeStrings, MyNodeTypeStrings.Length - 1)
                End If
            Next
        End Sub

        ''' <summary>
        ''' A string is compared with the stereotype, case-sensitively. Any other object is equal
        ''' only to this same instance.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If TypeOf obj Is String Then
                Return CStr(obj) = MyStereoType
            Else
                Return obj Is Me
            End If
        End Function

    End Class

    ''' <summary>
    ''' Filled by InitializeGlobalSettings with one entry per ENodeTypes value, in enum order.
    ''' </summary>
    Friend NodeTypes As New List(Of EclipseNodeType)

    ''' <summary>
    ''' Indexed by the integer value of ENodeTypes, so this order must match that enum. Entries
    ''' holding commas become several type strings.
    ''' </summary>
    Friend DefaultNodeTypeStrings() As String = {"Eclipse Database", "Patient Classification,Top level", _
        "Patient,Subject", "Session", "Report", "Trial,Take", "Subject", "Marker File", "Unknown Node Type"}

    Friend UserConfigurableTypes() As ENodeTypes = {ENodeTypes.EPatientClassification, ENodeTypes.EPatient, ENodeTypes.ESession, ENodeTypes.ETrial, ENodeTypes.EReport, ENodeTypes.ESubject}
    ''' <summary>
    ''' Indexed by the integer value of EColumnType, e.g. Name (0) gets 200 and Files (1) gets 80.
    ''' </summary>
    Friend DefaultColumnWidths() As Integer = {200, 80, 100, 100, 100, 100, 100, 100, 100, 100, 100, 100, 100, 100, 100, 100, 100, 100, 100, 100, 100, 100, 100}
    ''' <summary>
    ''' Display labels for the four C3D versions. Loading a scheme only overwrites the labels it
    ''' defines, so other labels carry over from the scheme loaded before.
    ''' </summary>
    Friend C3DVersionStrings() As String = {"Labelled", "Gap Filled", "Filtered", "Modelled"}

    Friend Enum EColumnType
        Name
        Files
        Created
        Modified
        Description
        Notes
        Type
        ForcePlate
        Classification
        Gender
        Side
        Diagnosis
        Injury
        Pathology
        Activity
    End Enum

    Friend ColumnLayoutArray As New List(Of Column)
    Friend Const DescValueKey As String = "DescValue"
    Friend Const NotesValueKey As String = "NotesValue"
    Friend Const ClassValueKey As String = "ClassValue"
    Friend Const DescMutExKey As String = "DescMutEx"
    Friend Const NotesMutExKey As String = "NotesMutEx"
    Friend Const ClassMutExKey As String = "ClassMutEx"

    Friend Const ColumnKey As String = "Column"
    Friend Const DescKey As String = "Descriptor"
    Friend Const WidthKey As String = "Width"


    ''' <summary>
    ''' One fixed value a column offers, with the colour it is shown in.
    ''' </summary>
    Friend Class ColumnValue
        Public MyValue As String = ""
        Public MyColour As Color = Color.Black

        Public Sub New()

        End Sub

        Public Sub New(ByVal value As String, ByVal colour As Color)
            MyValue = value
            MyColour = colour
        End Sub

        ''' <summary>
        ''' COLOUR holds an ARGB integer; when missing it parses as 0, which is fully transparent
        ''' black. A non-numeric COLOUR throws to the caller.
        ''' </summary>
        Public Sub New(ByRef xe As XElement)
            MyValue = If(xe.@VALUE, "")
            Dim s As String = If(xe.@COLOUR, "0")
            MyColour = Color.FromArgb(Integer.Parse(s))
        End Sub

        ''' <summary>
        ''' Reads value identifier+index, e.g. "DescValue0". For force-plate descriptions it also
        ''' reads the matching "FPColour" value. Returns Nothing when the value is missing or
        ''' reading fails, which is what ends the loop in Column.FromRegistry.
        ''' </summary>
        Public Shared Function FromRegistry(ByVal identifier As String, ByVal index As Integer) As ColumnValue
            Try
                Dim f = My.Computer.Registry.GetValue(REG_LOCATION, identifier + index.ToString, Nothing)
                If f IsNot Nothing Then
                    Dim fv As New ColumnValue
                    fv.MyValue = f.ToString
                    If identifier = FPDescKey Then
                        f = My.Computer.Registry.GetValue(REG_LOCATION, FPColourKey + index.ToString, Nothing)
                        If f IsNot Nothing Then
                            fv.MyColour = Color.FromArgb(Integer.Parse(f.ToString))
                        End If
                    End If
                    Return fv
                End If
            Catch ex As Exception

            End Try
            Return Nothing
        End Function

        Public Function WriteXML() As XElement
            Return New XElement(<ColumnValue VALUE=<%= MyValue %> COLOUR=<%= MyColour.ToArgb() %>/>)
        End Function
    End Class

    Friend Class Column
        Private MyType As EColumnType = EColumnType.Name
        Friend Property Type() As EColumnType
            Get
                Return MyType
            End Get
            Set(ByVal value As EColumnType)
                MyType = value
                If MyType = EColumnType.ForcePlate Then
                    If MyValues.Count <> ForceplateStrikeDesc.Length Then
                        While MyValues.Count < 4
                            MyValues.Add(New ColumnValue(ForceplateStrikeDesc(MyValues.Count), ForceplateStrikeColours(MyValues.Count)))
                        End While
                    End If
                End If
            End Set
        End Property

        Public MyName As String = ""
        Public MyWidth As Integer = 100
        Public MyValues As New List(Of ColumnValue)

        Public MyValuesAreMutuallyExclusiveInSession As Boolean = False

        ''' <summary>
        ''' Builds a column from registry values "Column&lt;n&gt;", "Descriptor&lt;n&gt;" and
        ''' "Width&lt;n&gt;". A missing name falls back to the type name and a missing width to
        ''' DefaultColumnWidths. Returns Nothing when "Column&lt;n&gt;" is absent or any parse
        ''' fails.
        ''' </summary>
        Public Shared Function FromRegistry(ByVal index As Integer) As Column
            Try
                Dim f = My.Computer.Registry.GetValue(REG_LOCATION, ColumnKey + index.ToString, Nothing)
                If f IsNot Nothing Then
                    Dim fc As New Column
                    fc.Type = CType([Enum].Parse(GetType(EColumnType), f.ToString), EColumnType)
                    f = My.Computer.Registry.GetValue(REG_LOCATION, DescKey + index.ToString, Nothing)
                    If f IsNot Nothing Then
                        fc.MyName = f.ToString
                    Else
                        fc.MyName = fc.Type.ToString
                    End If
                    f = My.Computer.Registry.GetValue(REG_LOCATION, WidthKey + index.ToString, Nothing)
                    If f IsNot Nothing Then
                        fc.MyWidth = Integer.Parse(f.ToString)
                    Else
                        fc.MyWidth = DefaultColumnWidths(fc.Type)
                    End If
                    Dim key As String = ""
                    Dim mutexKey As String = ""
                    ' Only Description, Notes, ForcePlate and Classification columns carry a list
                    ' of fixed values. Other types leave key empty and skip the value loading.
                    Select Case fc.Type
                        Case EColumnType.Description
                            key = DescValueKey
                            mutexKey = DescMutExKey
                        Case EColumnType.Notes
                            key = NotesValueKey
                            mutexKey = NotesMutExKey
                        Case EColumnType.ForcePlate
                            key = FPDescKey
                        Case EColumnType.Classification
                            key = ClassValueKey
                            mutexKey = ClassMutExKey
                    End Select
                    If key.Length > 0 Then
                        Dim i As Integer = 0
                        Dim fv As ColumnValue = ColumnValue.FromRegistry(key, i)
                        ' Values are cleared only once a first stored value exists, so a
                        ' ForcePlate column keeps the four defaults from the Type setter when the
                        ' registry holds none.
                        If fv IsNot Nothing Then
                            fc.MyValues.Clear()
                        End If
                        While fv IsNot Nothing
                            fc.MyValues.Add(fv)
                            i += 1
                            fv = ColumnValue.FromRegistry(key, i)
                        End While
                    End If
                    Return fc
                End If
            Catch ex As Exception

            End Try
            Return Nothing
        End Function

        Public Sub New()

        End Sub

        ''' <summary>
        ''' The Type setter runs first, so a ForcePlate column gets its defaults before any stored
        ''' values replace them. If a parse fails (e.g. WIDTH missing) a message box appears, and
        ''' the fields after the failure keep their defaults.
        ''' </summary>
        Public Sub New(ByRef xe As XElement)

            Try
                Type = [Enum].Parse(GetType(EColumnType), If(xe.@TYPE, EColumnType.Name.ToString))
                MyName = xe.@NAME
                MyWidth = Integer.Parse(xe.@WIDTH)
                MyValuesAreMutuallyExclusiveInSession = Boolean.Parse(If(xe.@MUTUALLYEXCLUSIVE, "False"))

                ' Stored values replace the defaults only when at least one ColumnValue element
                ' has a VALUE attribute.
                Dim p = From cv In xe.<ColumnValue> Where cv.@VALUE IsNot Nothing Select cv
                If p.Count > 0 Then
                    Me.MyValues.Clear()
                End If
                For Each el In p
                    Me.MyValues.Add(New ColumnValue(el))
                Next
            Catch ex As Exception
                MsgBox("Error parsing preferences: " + ex.Message, MsgBoxStyle.Critical, "ERROR")
            End Try
        End Sub

        Public Function WriteXML() As XElement
            Dim xs As New XElement(<Column TYPE=<%= Me.Type.ToString %> NAME=<%= Me.MyName %> WIDTH=<%= Me.MyWidth.ToString %> MUTUALLYEXCLUSIVE=<%= Me.MyValuesAreMutuallyExclusiveInSession.ToString %>></Column>)

            For Each val As ColumnValue In Me.MyValues
                xs.Add(val.WriteXML)
            Next
            Return xs
        End Function
    End Class

    ''' <summary>
    ''' One configurable file path described by an XML element: the element supplies the key and the
    ''' UI control IDs, and the path starts as DEFAULT under the program data folder.
    ''' </summary>
    Friend Class EclipseExternalFilePath
        Private MyXE As XElement
        Private MyPath As String

        Public ReadOnly Property Key As String
            Get
                Return MyXE.@KEY
            End Get
        End Property

        Public ReadOnly Property TextBoxID As String
            Get
                Return MyXE.@TEXTBOX
            End Get
        End Property

        Public ReadOnly Property ButtonID As String
            Get
                Return MyXE.@BUTTON
            End Get
        End Property

        Public Property FilePath As String
            Get
                Return MyPath
            End Get
            Set(ByVal Value As String)
                MyPath = Value
            End Set
        End Property

        Public Sub New(ByRef xe As XElement)
            MyXE = xe
            MyPath = Path.Combine(GetProgramDataFolder(), xe.@DEFAULT)
        End Sub

        ''' <summary>
        ''' Takes the PATH of the first Path element whose KEY matches. Without a match the current
        ''' path is kept.
        ''' </summary>
        Public Sub ReadXML(ByRef xe As XElement)
            Dim k = From p In xe.<Path> Where p.@KEY = Me.Key Select p
            If k.Count > 0 Then
                MyPath = k(0).@PATH
            End If
        End Sub

        Public Function WriteXML() As XElement
            Return New XElement(<Path KEY=<%= Me.Key %> PATH=<%= MyPath %>/>)
        End Function
    End Class

    ''' <summary>
    ''' A registered database file, with the time it was last opened and the name of its preference
    ''' scheme. Sorting orders databases most recently opened first.
    ''' </summary>
    Friend Class EclipseDatabase
        Implements IComparable

        Private MyPath As String
        Private MyLastOpenedTime As Date = Nothing
        Private MyPreferenceScheme As String = "Default"

        ''' <summary>
        ''' Exact, case-sensitive path match against RegisteredEclipseDatabases; returns Nothing if
        ''' none matches.
        ''' </summary>
        Public Shared Function Find(ByVal path As String) As EclipseDatabase
            Return RegisteredEclipseDatabases.Find(Function(item As EclipseDatabase) item.MyPath = path)
        End Function

        Public ReadOnly Property Name() As String
            Get
                Return IO.Path.GetFileNameWithoutExtension(MyPath)
            End Get
        End Property

        Public ReadOnly Property Folder() As String
            Get
                Return IO.Path.GetDirectoryName(MyPath)
            End Get
        End Property

        ''' <summary>
        ''' Reloads the module-wide layout for a scheme. Columns with a TYPE attribute are read, the
        ''' existing NodeTypes entries are updated, and any C3D labels the file defines are
        ''' overwritten. When the file is missing or has no usable columns, one column per
        ''' EColumnType is built with its enum name and default width.
        ''' </summary>
        Public Shared Sub InitializeColumnLayout(ByVal schemeName As String)
            ColumnLayoutArray.Clear()
            If File.Exists(GetPrefsFilePath(schemeName)) Then
                Dim root = XDocument.Load(GetPrefsFilePath(schemeName)).Root
                Dim p = From it In root.<Column> Where Not it.@TYPE Is Nothing Select it
                For Each el In p
                    ColumnLayoutArray.Add(New Column(el))
                Next
                For Each nt In NodeTypes
                    nt.ReadXML(root)
                Next
                If root.<C3DVersionStrings> IsNot Nothing Then
                    C3DVersionStrings(0) = If(root.<C3DVersionStrings>.@Version1, C3DVersionStrings(0))
                    C3DVersionStrings(1) = If(root.<C3DVersionStrings>.@Version2, C3DVersionStrings(1))
                    C3DVersionStrings(2) = If(root.<C3DVersionStrings>.@Version3, C3DVersionStrings(2))
                    C3DVersionStrings(3) = If(root.<C3DVersionStrings>.@Version4, C3DVersionStrings(3))
                End If
            End If

            If ColumnLayoutArray.Count = 0 Then
                For Each x As EColumnType In [Enum].GetValues(GetType(EColumnType))
                    Dim c As New Column
                    c.Type = x
                    c.MyName = x.ToString
                    c.MyWidth = DefaultColumnWidths(c.Type)
                    ColumnLayoutArray.Add(c)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Writes columns, node types and C3D labels to the scheme's file. This is the shape
        ''' InitializeColumnLayout reads back. Save errors are shown in a message box.
        ''' </summary>
        Public Shared Sub SaveColumnLayout(ByVal schemeName As String)
            Dim xs As New XElement(<EclipsePreferences></EclipsePreferences>)
            For Each a In ColumnLayoutArray
                xs.Add(a.WriteXML)
            Next
            For Each nt In NodeTypes
                xs.Add(nt.WriteXML)
            Next
            xs.Add(<C3DVersionStrings Version1=<%= C3DVersionStrings(0) %> Version2=<%= C3DVersionStrings(1) %> Version3=<%= C3DVersionStrings(2) %> Version4=<%= C3DVersionStrings(3) %>/>)

            Try
                xs.Save(GetPrefsFilePath(schemeName))
            Catch ex As Exception
                MessageBox.Show("Could not save preferences: " + ex.Message, "Eclipse Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub


        ''' <summary>
        ''' Setting the scheme reloads the shared ColumnLayoutArray, so the layout on screen follows
        ''' the database whose scheme was set last. The XML constructor sets the field directly and
        ''' triggers no reload.
        ''' </summary>
        Public Property Scheme As String
            Get
                Return MyPreferenceScheme
            End Get
            Set(value As String)
                MyPreferenceScheme = value
                Preferences.EclipseDatabase.InitializeColumnLayout(MyPreferenceScheme)
            End Set
        End Property

        Public ReadOnly Property ENFPath() As String
            Get
                Return MyPath
            End Get
        End Property

        Public ReadOnly Property LastOpened() As Date
            Get
                Return MyLastOpenedTime
            End Get
        End Property

        Public Sub SetTimeStamp()
            MyLastOpenedTime = Date.Now
        End Sub

        Public Sub New(ByVal p As String)
            MyPath = p
        End Sub

        ''' <summary>
        ''' Any exception leaves the remaining fields at their defaults: path Nothing, no time and
        ''' scheme "Default".
        ''' </summary>
        Public Sub New(ByRef xe As XElement)
            Try
                MyPath = xe.@PATH
                ' Parsed with the current culture, matching the ToString used in WriteXML, so a
                ' file only reads back reliably under the same culture. A missing or unreadable
                ' time is left at its default, and the scheme is still read.
                DateTime.TryParse(xe.@LASTOPENED, MyLastOpenedTime)
                MyPreferenceScheme = If(xe.@SCHEME, "Default")
            Catch ex As Exception
            End Try
        End Sub

        Public Function WriteXML() As XElement
            ' A database never stamped writes the default Date value as its time.
            Return New XElement(<EclipseDatabase PATH=<%= MyPath %> LASTOPENED=<%= MyLastOpenedTime.ToString %> SCHEME=<%= MyPreferenceScheme %>/>)
        End Function

        ''' <summary>
        ''' A string is compared with the file path, case-sensitively. Another database is equal
        ''' only when it is this same instance.
        ''' </summary>
        Public Overrides Function Equals(ByVal obj As Object) As Boolean
            If TypeOf obj Is String Then
                Return CStr(obj) = MyPath
            End If
            If TypeOf obj Is EclipseDatabase Then
                Return obj Is Me
            End If
            Return False
        End Function

        ''' <summary>
        ''' Reversed comparison: a later time on the other database returns 1, so Sort places newer
        ''' databases first. Non-database arguments and equal times give 0.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements System.IComparable.CompareTo
            Dim ed As EclipseDatabase = TryCast(obj, EclipseDatabase)
            If ed IsNot Nothing Then
                If ed.MyLastOpenedTime > Me.MyLastOpenedTime Then
                    Return 1
                End If
                If ed.MyLastOpenedTime < Me.MyLastOpenedTime Then
                    Return -1
                End If
            End If
            Return 0
        End Function

        Public Overrides Function ToString() As String
            Return Name + " (" + Folder + ")"
        End Function

    End Class

    ''' <summary>
    ''' Groups a column, a list entry and the sub-item being edited, so the three can be handed
    ''' around as one object.
    ''' </summary>
    Friend Class FixedValueDropDownUtilityClass
        Public MyColumn As Column
        Public MyListViewEntry As ListViewEntryModule.ListViewEntry
        Public MySubItem As ListViewItem.ListViewSubItem

        Public Sub New(ByRef col As Column, ByRef lve As ListViewEntryModule.ListViewEntry, ByRef sublvi As ListViewItem.ListViewSubItem)
            MyColumn = col
            MyListViewEntry = lve
            MySubItem = sublvi
        End Sub
    End Class

    Friend Const FPDescKey As String = "FPDesc"
    Friend Const FPColourKey As String = "FPColour"

    Friend RegisteredEclipseDatabases As New List(Of EclipseDatabase)

    ''' <summary>
    ''' Builds "&lt;name&gt;.EclipsePreferences" in the public documents folder, e.g. "Default"
    ''' gives "Default.EclipsePreferences".
    ''' </summary>
    Private Function GetPrefsFilePath(ByVal name As String) As String
        Return Path.Combine(Utils.GetPublicDocumentsFolder(True), name + ".EclipsePreferences")
    End Function

    ''' <summary>
    ''' Rebuilds all global state. NodeTypes is rebuilt first because loading a scheme only updates
    ''' existing entries. The polygon adapter path is then resolved. Finally the database list is
    ''' loaded, seeding the settings files from the program-data defaults on first run.
    ''' </summary>
    Public Sub InitializeGlobalSettings()
        Dim folder As String = Utils.GetPublicDocumentsFolder(True)
        NodeTypes.Clear()
        For Each nodeType As ENodeTypes In [Enum].GetValues(GetType(ENodeTypes))
            ' Both arrays are indexed by the enum's integer value, so each node type pairs with
            ' the stereotype and default strings at its position.
            NodeTypes.Add(New EclipseNodeType(Globals.StereoTypeStrings(nodeType), DefaultNodeTypeStrings(nodeType)))
        Next
        SubjectMeasurementsModule.LoadXMLMapFile()
        Dim ReportFileName As String = My.Computer.FileSystem.SpecialDirectories.ProgramFiles
        ReportFileName = Path.Combine(ReportFileName, "dornevo")
        ReportFileName = Path.Combine(ReportFileName, "ProEclipse")
        ReportFileName = Path.Combine(ReportFileName, SubjectMeasurementsModule.PolygonAdapterFilename)
        ' The adapter file name is tried as given, i.e. relative to the current directory, before
        ' the program files location.
        If File.Exists(SubjectMeasurementsModule.PolygonAdapterFilename) Then
            ReportPolygonReportToFusionPath = SubjectMeasurementsModule.PolygonAdapterFilename
        ElseIf File.Exists(ReportFileName) Then
            ReportPolygonReportToFusionPath = ReportFileName
        End If
        RegisteredEclipseDatabases.Clear()
        Dim xeXML As XElement
        ' First run: builds the global settings from the defaults file, copying its Startup,
        ' FusionFile and CurrentFolder attributes and all EclipseDatabase elements. Its Column and
        ' NodeType elements become the "Default" scheme file. Both files are written even when no
        ' defaults file exists, and save errors are ignored.
        If Not File.Exists(Path.Combine(Utils.GetPublicDocumentsFolder(True), RegisteredEclipseDatabasesFilename)) Then
            xeXML = New XElement(<EclipseGlobalSettings></EclipseGlobalSettings>)
            Dim xePreferences As New XElement(<EclipsePreferences></EclipsePreferences>)
            If File.Exists(Path.Combine(GetProgramDataFolder(), DefaultPrefsFilename)) Then
                Dim xeDefault As XElement = XDocument.Load(Path.Combine(GetProgramDataFolder(), DefaultPrefsFilename)).Root
                xeXML.@Startup = xeDefault.@Startup
                xeXML.@FusionFile = xeDefault.@FusionFile
                xeXML.@CurrentFolder = xeDefault.@CurrentFolder
                Dim p = From el In xeDefault...<EclipseDatabase> Select el
                For Each it In p
                    xeXML.Add(it)
                Next
                Dim q = From el In xeDefault...<Column> Select el
                For Each it In q
                    xePreferences.Add(it)
                Next
                q = From el In xeDefault...<NodeType> Select el
                For Each it In q
                    xePreferences.Add(it)
                Next
            End If
            Try
                xeXML.Save(Path.Combine(Utils.GetPublicDocumentsFolder(True), RegisteredEclipseDatabasesFilename))
            Catch ex As Exception

            End Try
            Try
                xePreferences.Save(GetPrefsFilePath("Default"))
            Catch ex As Exception

            End Try
        Else
            xeXML = XDocument.Load(Path.Combine(Utils.GetPublicDocumentsFolder(True), RegisteredEclipseDatabasesFilename)).Root
        End If
        Dim i As Integer = 0
        If xeXML Is Nothing Then
            ' Fallback source: database paths are read from indexed registry values until the
            ' first empty or missing one.
            Dim s As String = CStr(My.Computer.Registry.GetValue(REG_VALNEBEX_LOCATION, EclipseNodePathKey + i.ToString, ""))
            While Not String.IsNullOrEmpty(s)
                RegisteredEclipseDatabases.Add(New EclipseDatabase(s))
                i += 1
                s = CStr(My.Computer.Registry.GetValue(REG_VALNEBEX_LOCATION, EclipseNodePathKey + i.ToString, ""))
            End While
        Else
            FusionXMLFileFolder = If(xeXML.@FusionFile, "")
            ' With no CurrentFolder attribute the browser starts in its public documents folder.
            AsmCurrentFolder = If(xeXML.@CurrentFolder, Utils.GetPublicDocumentsFolder(True))
            Dim p = From el In xeXML.<EclipseDatabase> Select el
            For Each it In p
                If Not it.@PATH Is Nothing Then
                    ' Paths already registered (exact match) are skipped, so duplicate elements in
                    ' the file load only once.
                    If EclipseDatabase.Find(it.@PATH) Is Nothing Then
                        RegisteredEclipseDatabases.Add(New EclipseDatabase(it))
                    End If
                End If
            Next
            ' Nothing when no registered database has exactly the path in the Startup attribute.
            StartupDatabase = EclipseDatabase.Find(xeXML.@Startup)
        End If
        RegisteredEclipseDatabases.Sort()
    End Sub
End Module
