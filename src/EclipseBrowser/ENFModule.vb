''' <summary>
''' Represents an Eclipse extension file and its sections and keys
''' </summary>
Module ENFModule

    ''' <summary>
    ''' Section and key names used in extension files; ENF_NodeType and ENF_TrialType hold the same
    ''' text, so both match the same key.
    ''' </summary>
    Public Const ENF_CREATIONDATEANDTIME = "CREATIONDATEANDTIME"
    Public Const ENF_DESCRIPTION As String = "DESCRIPTION"
    Public Const ENF_NOTES As String = "NOTES"
    Public Const ENF_STAGES As String = "STAGES"
    Public Const ENF_GENDER As String = "GENDER"
    Public Const ENF_SIDE As String = "SIDE"
    Public Const ENF_DIAGNOSIS As String = "DIAGNOSIS"
    Public Const ENF_INJURY As String = "INJURY"
    Public Const ENF_ACTIVITY As String = "ACTIVITY"
    Public Const ENF_PATHOLOGY As String = "PATHOLOGY"
    Public Const ENF_FP As String = "FP"

    Public Const ENF_INFO_EXTENSION As String = "_INFO"
    Public Const ENF_NodeInformation As String = "Node Information"
    Public Const ENF_NodeType As String = "TYPE"
    Public Const ENF_TrialType As String = "TYPE"
    Public Const ENF_Globalid As String = "globalid"
    Public Const ENF_SUBJECTS As String = "SUBJECTS"
    Public Const ENF_FILENAME As String = "FILENAME"
    Public Const ENF_SUBJECTNAME As String = "SUBJECTNAME"
    Public Const ENF_NAME As String = "NAME"

    Public Class ENFEntry
        Dim Section As String
        ''' <summary>
        ''' Keys and Values are parallel lists: the value at index i belongs to the key at index i,
        ''' and AddKey only ever appends to both together or replaces in place, keeping them
        ''' aligned.
        ''' </summary>
        Dim Keys As New ArrayList
        Dim Values As New ArrayList

        Sub New(ByVal s As String)
            Section = s
        End Sub

        ''' <summary>
        ''' Returns the section as a string
        ''' </summary>
        Public Function GetSection() As String
            Return Section
        End Function

        ''' <summary>
        ''' Each key is followed by a semicolon, so keys A and B give "A;B;" and an entry with no
        ''' keys gives an empty string.
        ''' </summary>
        Public Function EnumKeys() As String
            Dim s As String = ""
            For Each k As String In Keys
                s &= k & ";"
            Next
            Return s
        End Function

        ''' <summary>
        ''' Returns True if the s is equal to this instance's Section
        ''' </summary>
        Public Function IsSameSection(ByVal s As String) As Boolean
            ' The prefix rule applies only when the text before the first space is listed in
            ' Globals.AsmListOfKeysThatCanHaveSubjectName, and a space at index 0 never triggers
            ' it. For s = "KEY x" with "KEY" listed, the section matches when it starts with "KEY"
            ' and is longer than "KEY". Any other s must equal the section exactly, including
            ' case.
            If s.IndexOf(" ") > 0 AndAlso Array.IndexOf(Globals.AsmListOfKeysThatCanHaveSubjectName, s.Substring(0, s.IndexOf(" "))) >= 0 Then
                s = s.Substring(0, s.IndexOf(" "))
                If Section.Length > s.Length AndAlso Section.Substring(0, s.Length) = s Then Return True
                Return False
            End If
            If s = Section Then Return True
            Return False
        End Function

        Sub AddKey(ByVal k As String, ByVal v As String)
            ' An existing key gets its value overwritten in place, so keys stay unique and keep
            ' the order they were first added in.
            Dim idx As Integer = Keys.IndexOf(k)
            If idx >= 0 Then
                Values(idx) = v
            Else
                Keys.Add(k)
                Values.Add(v)
            End If
        End Sub

        Function GetValue(ByRef key As String) As String
            Dim idx As Integer = Keys.IndexOf(key)
            If idx >= 0 Then
                Return Values.Item(idx)
            End If
            ' A missing key returns Nothing rather than raising an error, so callers must check
            ' for it.
            Return Nothing
        End Function

        Function GetKeyCount() As Integer
            Return Keys.Count
        End Function

        Function GetKey(ByVal index As Integer) As String
            ' An index at or past the key count returns Nothing.
            If index < Keys.Count Then Return Keys.Item(index)
            Return Nothing
        End Function

        Function GetValue(ByVal index As Integer) As String
            If index < Values.Count Then Return Values.Item(index)
            Return Nothing
        End Function

    End Class

    Public Function GetENFSectionString(ByRef e As ENFEntry) As String
        ' The section name is wrapped in square brackets, so "NOTES" gives "[NOTES]".
        Return "[" & e.GetSection & "]"
    End Function

    Public Function GetENFKeyString(ByRef key As String, ByRef val As String) As String
        Return key & "=" & val
    End Function

    Public Function GetENFDateString(ByRef key As String, ByRef d As System.DateTime)
        ' The fields come out as year, month, day, hour, minute, second, joined by commas and
        ' written without zero padding, so month 3 gives "3", not "03".
        Return key & "=" & d.Year.ToString & "," & d.Month.ToString & "," & d.Day.ToString & "," & d.Hour.ToString & "," & d.Minute.ToString & "," & d.Second.ToString
    End Function

End Module
