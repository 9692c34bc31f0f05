Option Explicit On
Option Strict On

Imports System.Globalization
Imports System.Xml.Linq

Module SubjectMeasurementsModule
#Region " Public variables "

    ''' <summary>
    ''' A list containing the subject measurements as defined in the session XML file
    ''' </summary>
    Public subjectMeasurements As New ArrayList

    ''' <summary>
    ''' List containing the fields that can be used as subject measurements which are present in the fusion session file
    ''' </summary>
    Public FusionNames As New ArrayList

    ''' <summary>
    ''' List containing the fields that are going to be mapped to the FusionNames
    ''' </summary>
    Public ValnebexNames As New ArrayList

    ''' <summary>
    ''' List containing the extra files that need to be copied to the temporary input directory
    ''' </summary>
    Public ExtraFilesToCopy As New ArrayList

    ''' <summary>
    ''' Filename of the platform adapter
    ''' </summary>
    Public PolygonAdapterFilename As String = "Contemplas.Fusion.Valnebex.TestAdapter.exe"
#End Region

#Region " Public methods "

    ''' <summary>
    ''' Reads in the XML mapping file defining the field names that are used
    ''' </summary>
    Public Sub LoadXMLMapFile()

        Dim filename As String = My.Computer.FileSystem.SpecialDirectories.ProgramFiles
        filename = IO.Path.Combine(filename, "dornevo")
        filename = IO.Path.Combine(filename, "proeclipse")
        filename = IO.Path.Combine(filename, "Fusion2ValnebexMap.xml")

        ' A missing mapping file is not an error: the lists stay empty and the default adapter
        ' filename is kept.
        If Not IO.File.Exists(filename) Then Return

        Dim xd As XDocument = XDocument.Load(filename)
        Dim xmllist As IEnumerable

        ' The mapping element is found at any depth, and every child node must be an element,
        ' because a comment or text node fails the XElement cast in the loop below.
        xmllist = xd...<FusionFieldMapping>.Nodes

        For Each xel As XElement In xmllist
            With xel
                Select Case xel.Name
                    Case "SubjectParameter"
                        ' Pairs are only added together, so FusionNames and ValnebexNames stay
                        ' aligned by index.
                        If .@FusionName Is Nothing OrElse .@ValnebexName Is Nothing Then
                            Continue For
                        End If

                        FusionNames.Add(.@FusionName)
                        ValnebexNames.Add(.@ValnebexName)
                    Case "PolygonAdapterFilename"
                        ' If the element appears more than once, the last one wins.
                        PolygonAdapterFilename = xel.Value

                    Case "PolygonExtraFilesToCopy"
                        If .@Name Is Nothing Then
                            Continue For
                        End If

                        ExtraFilesToCopy.Add(.@Name)

                End Select
            End With
        Next


    End Sub


    ''' <summary>
    ''' Renames a measurement through the mapping file and stores it with a "$" prefix. Names with
    ''' no mapping keep their own name. The value is parsed with the invariant culture, so "1.75"
    ''' gives 1.75 in every locale. A missing attribute or unparsable value throws.
    ''' </summary>
    Public Sub AddElementToList(ByRef e As XElement)
        Dim before As String = e.Attribute("name").Value
        ' With duplicate FusionNames, the first match decides the mapped name.
        Dim index As Integer = FusionNames.IndexOf(before)

        If index >= 0 Then
            before = CType(ValnebexNames.Item(index), String)
        End If

        subjectMeasurements.Add(New SubjectMeasurement("$" & before, _
                                                       Double.Parse(e.Attribute("value").Value, NumberFormatInfo.InvariantInfo)))

    End Sub
#End Region


End Module
