Imports System.IO

Public Class C3DFile
    Private MyParamSectionStart As Byte = 0 ' INDICATES START OF PARAMETER SECTION (IN BLOCKS)
    Private MyParamHeaderID As UShort = 0   ' DON'T REMEMBER WHAT THIS BYTE REPRESENTS
    Private MyFileIsValid As Boolean = True
    Private MyErrorMessage As String        ' DESCRIBES ERROR IN FILE IF MyFileIsValid = FALSE
    ''' <summary>
    ''' Raw bytes of the whole file, loaded by the constructor and kept in memory. ToSingle rewrites
    ''' the four bytes of each non-PC float it decodes in place, so after loading these bytes can
    ''' differ from the file on disk.
    ''' </summary>
    Friend MyC3DData() As Byte = Nothing
    ''' <summary>
    ''' Starts with 128 empty slots for groups found while reading. The constructor shrinks it to
    ''' the number of groups actually read, and SetParameterValue appends new groups. Lookups by
    ''' name or ID use Array.IndexOf, which matches through C3D_GROUP.Equals.
    ''' </summary>
    Private MyC3DGroups(127) As C3D_GROUP
    ''' <summary>
    ''' Shared by every C3DFile instance. Loading a file sets it from that file's parameter header,
    ''' and ToSingle reads it, so opening a second file changes how floats are decoded for any
    ''' instance that decodes afterwards.
    ''' </summary>
    Shared MyDataFormat As EC3DDataFormats = EC3DDataFormats.PC
    ''' <summary>
    ''' Common base for groups and parameters. It holds the name, the description and the locked
    ''' flag, plus the UTF-8 helpers both use to read and write their text fields.
    ''' </summary>
    Private Class C3D_BASE
        Protected MyName As String
        Protected MyDescription As String
        Protected MyIsLocked As Boolean

        Public Sub New()
            MyDescription = ""
            MyIsLocked = False
        End Sub
        Protected Function GetEncodedBytes(s As String) As Byte()
            Return System.Text.Encoding.UTF8.GetBytes(s)
        End Function
        Protected Function GetEncodedString(data() As Byte, index As Integer, nLength As Integer) As String
            Return System.Text.Encoding.UTF8.GetString(data, index, nLength)
        End Function
        ''' <summary>
        ''' Returns the UTF-8 byte count of s as a byte. With bNegate it returns 256 minus the
        ''' count, the form used to flag a locked name: a locked 5-byte name gives 251.
        ''' Convert.ToByte throws OverflowException for any result above 255.
        ''' </summary>
        Protected Function GetEncodedBytesLength(s As String, Optional bNegate As Boolean = False) As Byte
            If bNegate Then
                Return Convert.ToByte(256 - GetEncodedBytes(s).Length)
            Else
                Return Convert.ToByte(GetEncodedBytes(s).Length)
            End If
        End Function
        ''' <summary>
        ''' Writes s as UTF-8, then pads it with spaces up to fixedLength. Text as long as
        ''' fixedLength or longer is written whole and never cut, so a fixed-width field stays
        ''' aligned only if fixedLength is at least the longest string.
        ''' </summary>
        Protected Sub SaveString(ByRef outStream As Stream, ByRef s As String, Optional fixedLength As Integer = 0)
            Dim b As Byte() = GetEncodedBytes(s)
            outStream.Write(b, 0, b.Length)
            If b.Length < fixedLength Then
                For i As Integer = b.Length To fixedLength - 1
                    outStream.WriteByte(32)
                Next
            End If
        End Sub
    End Class
    ''' <summary>
    ''' A parameter group: its name, description and ID, plus the parameters that belong to it. The
    ''' file constructor reads groups from the parameter section and fills MyC3DParams afterwards.
    ''' Save writes the group record followed by each of its parameters.
    ''' </summary>
    <System.Diagnostics.DebuggerDisplay("Name = {MyName} ID = {MyID}")>
    Private Class C3D_GROUP
        Inherits C3D_BASE
        Protected MyID As Byte
        Public MyC3DParams() As C3D_PARAM = {}
        ''' <summary>
        ''' Parses one group record at index and leaves index on the next record. The record holds
        ''' the name length (above 128 means locked), the ID byte, the name, a 2-byte offset to the
        ''' next record counted from the offset field itself, then the description length and
        ''' description. Example: bytes 4, 254, "TEST" and offset 7 give name TEST, ID 2, and index
        ''' advances 6 + 7 = 13 bytes.
        ''' </summary>
        Public Sub New(ByRef index As Integer, ByRef data() As Byte)
            Dim count As Byte = data(index)
            If count > 128 Then
                count = 256 - count
                MyIsLocked = True
            End If
            ' Group IDs are negative signed bytes in the file. 256 minus the raw byte gives the
            ' positive number that parameters store, so raw 255 becomes ID 1.
            MyID = 256 - data(index + 1)
            MyName = GetEncodedString(data, index + 2, count)
            index += (count + 2)

            ' The offset lets the reader skip any bytes after the description without interpreting
            ' them.
            Dim sectionSize As UInt16 = BitConverter.ToUInt16(data, index)
            count = data(index + 2)
            MyDescription = GetEncodedString(data, index + 3, count)
            index += sectionSize
        End Sub
        ''' <summary>
        ''' Builds an empty, unlocked group for SetParameterValue when a value is set on a group
        ''' name the file lacks.
        ''' </summary>
        Public Sub New(groupName As String, ID As Byte)
            MyName = groupName
            MyDescription = ""
            MyIsLocked = False
            MyID = ID
        End Sub
        ''' <summary>
        ''' Writes the group record in the layout the reading constructor parses, then each
        ''' parameter of the group right after it. The offset written is the description length plus
        ''' 3: the 2-byte offset, the length byte and the description.
        ''' </summary>
        Public Sub Save(ByRef outStream As Stream)
            outStream.WriteByte(GetEncodedBytesLength(MyName, MyIsLocked))
            ' Turns the positive ID back into its negative byte form, so ID 2 is written as 254.
            outStream.WriteByte(Convert.ToByte(256 - MyID))
            SaveString(outStream, MyName, 0)
            C3DConstants.SaveUInt16(outStream, GetEncodedBytesLength(MyDescription) + 3)
            outStream.WriteByte(GetEncodedBytesLength(MyDescription))
            SaveString(outStream, MyDescription, 0)
            For Each Param As C3D_PARAM In MyC3DParams
                Param.Save(outStream)
            Next
        End Sub
        Public ReadOnly Property Name() As String
            Get
                Return MyName
            End Get
        End Property
        Public ReadOnly Property Description() As String
            Get
                Return MyDescription
            End Get
        End Property
        Public ReadOnly Property ID() As Byte
            Get
                Return MyID
            End Get
        End Property
        ''' <summary>
        ''' Lets Array.IndexOf on the group array match a Byte against the ID and a String against
        ''' the name. Any other object matches only this instance. GetParameterValue,
        ''' GetParameterLength and the constructor's parameter sorting depend on this.
        ''' </summary>
        Public Overloads Overrides Function Equals(obj As Object) As Boolean
            If TypeOf (obj) Is Byte Then
                Return CByte(obj) = MyID
            ElseIf TypeOf (obj) Is String Then
                Return CStr(obj) = MyName
            Else
                Return obj Is Me
            End If
        End Function
        ''' <summary>
        ''' Sets a value on the named parameter, creating that parameter at the end of the group if
        ''' no parameter has the name. Indexes above 255 go to numbered follow-on parameters. Index
        ''' 300 becomes index 44 of the name with 2 appended (LABELS2 for LABELS), and 600 becomes
        ''' index 88 of the name with 3 appended.
        ''' </summary>
        Public Sub SetParameterValue(paramName As String, ByRef value As Object, Optional index As Integer = -1)
            Dim num As Integer = 1
            While index > 255
                index -= 256
                num += 1
            End While
            If num > 1 Then
                paramName &= num.ToString
            End If
            For Each p As C3D_PARAM In MyC3DParams
                If p.Name = paramName Then
                    p.SetParameterValue(value, index)
                    Return
                End If
            Next
            ' Grows the array by one slot. The new parameter takes this group's ID, so it stays
            ' attached to this group.
            ReDim Preserve MyC3DParams(MyC3DParams.Length)
            MyC3DParams(MyC3DParams.Length - 1) = New C3D_PARAM(paramName, MyID)
            MyC3DParams(MyC3DParams.Length - 1).SetParameterValue(value, index)
        End Sub
    End Class
    ''' <summary>
    ''' One parameter: its name, group ID, dimension sizes and values. Values are held as a
    ''' one-level Object array over the last dimension, and each element is a scalar, a String, or
    ''' an array holding the remaining dimensions. The reading constructor builds this shape, and
    ''' Save recomputes type and sizes from the values held.
    ''' </summary>
    <System.Diagnostics.DebuggerDisplay("Name = {MyName} ID = {MyGroupID}")>
    Private Class C3D_PARAM
        Inherits C3D_BASE
        ''' <summary>
        ''' Positive ID that matches C3D_GROUP.ID, used to attach the parameter to its group.
        ''' </summary>
        Private MyGroupID As Byte
        ''' <summary>
        ''' Number of dimensions held in MyValues. For string parameters it excludes the
        ''' string-width dimension the file counts: labels read with two file dimensions keep 1
        ''' here, and Save adds 1 back.
        ''' </summary>
        Private MyDimensionCount As Integer = 0
        Private MyValues() As Object = {}
        ''' <summary>
        ''' Element size read from the file: 1, 2 or 4 for numbers, and 255 (the byte form of -1)
        ''' for characters. Save reuses it only when the parameter holds no values.
        ''' </summary>
        Private MyReadObjectSizeInBytes As Byte = 0
        ''' <summary>
        ''' Dimension sizes exactly as read, string width included. Save writes them back unchanged
        ''' when the parameter has no values.
        ''' </summary>
        Private MyDimensionSizes() As Byte = {}
        ''' <summary>
        ''' Set by the Value getter. SaveAsXML lists only parameters never read this way.
        ''' </summary>
        Private MyHasBeenRead As Boolean = False

        ''' <summary>
        ''' Appends a PARAM element with the name and, when present, the description. When values
        ''' exist it adds a Value attribute with the single value or the text from
        ''' C3DConstants.ObjectArrayToString.
        ''' </summary>
        Public Sub SaveXML(ByRef parentXE As XElement)
            Dim xe As XElement

            xe = New XElement("PARAM")
            xe.@Name = MyName
            If Not String.IsNullOrEmpty(MyDescription) Then xe.@Description = MyDescription
            If MyValues.Length > 0 Then
                xe.@Value = If(MyDimensionCount = 0, MyValues(0).ToString, C3DConstants.ObjectArrayToString(MyValues))
            End If
            parentXE.Add(xe)
        End Sub
        Public Sub New()
        End Sub
        Public Sub New(paramName As String, parentGroupID As Byte)
            MyName = paramName
            MyGroupID = parentGroupID
        End Sub
        ''' <summary>
        ''' Parses one parameter record at index and leaves index at the next record. After the name
        ''' come a 2-byte offset to the next record, the element size, the dimension count, one byte
        ''' per dimension, the data with the first dimension varying fastest, and the description.
        ''' The data loops move index, while endPosition, taken from the offset, decides where the
        ''' next record starts.
        ''' </summary>
        Public Sub New(ByRef index As Integer, ByRef data() As Byte)
            Dim endPosition As Integer  ' Specifies where parameter section ends

            ' READ NAME
            Dim textLength As Byte = data(index)
            If textLength > 128 Then
                textLength = 256 - textLength
                MyIsLocked = True
            End If
            MyGroupID = data(index + 1)
            MyName = GetEncodedString(data, index + 2, textLength)
            index += (textLength + 2)

            ' READ AND SKIP OVER SIZE OF THIS SECTION
            endPosition = index + BitConverter.ToUInt16(data, index)

            ' READ DATA (WITHOUT ADJUSTING INDEX POINTER)
            MyReadObjectSizeInBytes = data(index + 2)
            MyDimensionCount = data(index + 3)
            ' With no dimensions this gives an empty array, and the data is one value.
            ReDim MyDimensionSizes(MyDimensionCount - 1)
            If MyDimensionCount > 0 Then
                Dim i As Byte
                For i = 0 To MyDimensionCount - 1
                    MyDimensionSizes(i) = data(index + 4 + i)
                Next
            End If

            ' ADJUST INDEX TO GET TO DESCRIPTION DATA
            index += 4 + MyDimensionCount

            ' COPY DATA INTO STRING ARRAYS
            If MyReadObjectSizeInBytes = 255 Then
                ' SKIP SIZES OF EACH STRING AND FIND SHORTEST STRING LENGTH
                MyDimensionCount -= 1
                ' The first file dimension is the fixed string width, so after the decrement the
                ' cases are one string, a list of strings, or a list of string lists. Example:
                ' sizes 16 and 30 give 30 strings read 16 bytes each. Sizes 8, 4 and 3 give 3
                ' arrays of 4 strings of 8 bytes.
                Select Case MyDimensionCount

                    Case 0
                        ReDim MyValues(0)
                        MyValues(0) = ExtractStringAndAdjustIndex(index, data, MyDimensionSizes(0))

                    Case 1
                        ReDim MyValues(MyDimensionSizes(1) - 1)
                        Dim i As Integer
                        For i = 0 To MyDimensionSizes(1) - 1
                            MyValues(i) = ExtractStringAndAdjustIndex(index, data, MyDimensionSizes(0))
                        Next

                    Case 2
                        ReDim MyValues(MyDimensionSizes(2) - 1)
                        Dim i, j As Integer
                        For i = 0 To MyDimensionSizes(2) - 1
                            MyValues(i) = New String(MyDimensionSizes(1) - 1) {}
                            For j = 0 To MyDimensionSizes(1) - 1
                                MyValues(i)(j) = ExtractStringAndAdjustIndex(index, data, MyDimensionSizes(0))
                            Next
                        Next

                    ' A string parameter with more than three file dimensions stops loading. The
                    ' exception reaches the file constructor's Catch, which marks the file
                    ' invalid.
                    Case Else   ' Multi-dimensional string arrays don't exist so far as I know
                        Throw New Exception("READING PARAMETER " & MyName & ": INVALID STRING DIMENSION")
                End Select
            Else
                ' EXTRACT NUMBERS
                Dim numType As Type

                ' The element size picks the .NET type. 1- and 2-byte values are unsigned only for
                ' names in C3DConstants.C3D_UnsignedParameters and signed otherwise. 4-byte values
                ' are Single, and any other size stops loading.
                Select Case MyReadObjectSizeInBytes
                    Case 1 : numType = If(Array.IndexOf(C3DConstants.C3D_UnsignedParameters, MyName) >= 0, GetType(Byte), GetType(SByte))
                    Case 2 : numType = If(Array.IndexOf(C3DConstants.C3D_UnsignedParameters, MyName) >= 0, GetType(UInt16), GetType(Short))
                    Case 4 : numType = GetType(Single)
                    Case Else : Throw New Exception("UNKNOWN TYPE IN PARAMETER")
                End Select

                ' Because the first dimension varies fastest, the outer MyValues array runs over
                ' the last dimension. Sizes 3 and 10 give 10 arrays of 3 values. Sizes 2, 3 and 4
                ' give 4 arrays of 3 by 2, with the first file dimension as the second index.
                Select Case MyDimensionCount
                    Case 0
                        ReDim MyValues(0)
                        MyValues(0) = ExtractValueAndAdjustIndex(index, data, numType)

                    Case 1
                        ReDim MyValues(MyDimensionSizes(0) - 1)
                        Dim i As Integer
                        For i = 0 To MyDimensionSizes(0) - 1
                            MyValues(i) = ExtractValueAndAdjustIndex(index, data, numType)
                        Next

                    Case 2
                        ReDim MyValues(MyDimensionSizes(1) - 1)
                        Dim i, j As Integer
                        For i = 0 To MyDimensionSizes(1) - 1
                            ' Array.CreateInstance gives a typed array, so values keep the width
                            ' chosen above and Save writes them at that width.
                            MyValues(i) = Array.CreateInstance(numType, MyDimensionSizes(0))
                            For j = 0 To MyDimensionSizes(0) - 1
                                MyValues(i)(j) = ExtractValueAndAdjustIndex(index, data, numType)
                            Next
                        Next

                    Case 3
                        ReDim MyValues(MyDimensionSizes(2) - 1)
                        Dim i, j, k As Integer
                        For i = 0 To MyDimensionSizes(2) - 1
                            MyValues(i) = Array.CreateInstance(numType, MyDimensionSizes(1), MyDimensionSizes(0))
                            For j = 0 To MyDimensionSizes(1) - 1
                                For k = 0 To MyDimensionSizes(0) - 1
                                    MyValues(i)(j, k) = ExtractValueAndAdjustIndex(index, data, numType)
                                Next
                            Next
                        Next

                    Case Else
                        Throw New Exception("READING PARAMETER " & MyName & ": INVALID DIMENSION")
                End Select
            End If

            ' READ DESCRIPTION
            textLength = data(index)
            MyDescription = GetEncodedString(data, index + 1, textLength)
            ' Jumping to the offset-based end skips anything after the description, however many
            ' bytes the data loops consumed.
            index = endPosition
        End Sub
        ''' <summary>
        ''' Decodes a fixed-width field and strips trailing whitespace and NUL characters, but
        ''' advances index by the full width. Example: "RHEE" padded with spaces to 16 bytes returns
        ''' "RHEE" and moves index by 16.
        ''' </summary>
        Private Function ExtractStringAndAdjustIndex(ByRef index As Integer, ByRef data() As Byte, len As Integer) As String
            Dim s As String = GetEncodedString(data, index, len)
            Dim i As Integer = s.Length - 1
            While i >= 0 AndAlso (Char.IsWhiteSpace(s(i)) OrElse s(i) = Chr(0))
                i -= 1
            End While

            index += len
            Return s.Substring(0, i + 1)
        End Function
        ''' <summary>
        ''' Reads one value of the given type at index and advances index by its size. The 2-byte
        ''' types use BitConverter's byte order. Only Single goes through ToSingle, which applies
        ''' the DEC or MIPS layout.
        ''' </summary>
        Private Function ExtractValueAndAdjustIndex(ByRef index As Integer, ByRef data() As Byte, valueType As Type) As Object
            Dim ret As Object = Nothing

            If valueType Is GetType(Byte) Then
                ret = data(index)
            ElseIf valueType Is GetType(SByte) Then
                ' Gives the two's-complement value of the raw byte, so 200 becomes -56.
                If data(index) >= 128 Then
                    ret = Convert.ToSByte(data(index) - 256)
                Else
                    ret = Convert.ToSByte(data(index))
                End If
            ElseIf valueType Is GetType(UInt16) Then
                ret = BitConverter.ToUInt16(data, index)
            ElseIf valueType Is GetType(Int16) Then
                ret = BitConverter.ToInt16(data, index)
            ElseIf valueType Is GetType(Single) Then
                ret = C3DFile.ToSingle(data, index)
            Else
                Throw New Exception("ExtractValueAndAdjustIndex() UNKNOWN TYPE")
            End If

            ' Len on a boxed value gives the storage size of its type, so index moves by 1, 2 or
            ' 4.
            index += Len(ret)
            Return ret
        End Function
        ''' <summary>
        ''' Picks the element size Save writes from the type of the first value or its first inner
        ''' element. Strings give 255, Byte or SByte give 1, 16-bit integers give 2 and Single gives
        ''' 4; any other type throws and Save fails. For strings it also sets maxStringLength to the
        ''' longest UTF-8 encoding, never below 16. With no values it returns the size read from the
        ''' file and leaves maxStringLength untouched.
        ''' </summary>
        Private Function GetObjectSizeInBytes(ByRef maxStringLength As Integer) As Byte
            If MyValues.Length = 0 Then
                ' RETURN SAME VALUE TAKEN FROM FILE IF NO DATA IS PRESENT
                Return MyReadObjectSizeInBytes
            Else
                ' DETERMINE DIMENSION SIZE
                Dim Val As Object = Nothing
                Dim dimension As Integer = 0

                maxStringLength = 16    ' CARBON'S VERSION USES THIS AS STRING SIZE REGARDLESS OF ITS VALUE IN THE FILE

                ' Only rank-1 and rank-2 inner arrays are sampled. A three-dimensional numeric
                ' parameter holds rank-2 inner arrays, so their element (0, 0) is used.
                If TypeOf (MyValues(0)) Is Array Then
                    dimension = CType(MyValues(0), Array).Rank
                    If dimension = 1 Then
                        Val = MyValues(0)(0)
                    End If
                    If dimension = 2 Then
                        Val = MyValues(0)(0, 0)
                    End If
                Else
                    Val = MyValues(0)
                End If

                ' Example: labels "LHEE" and one of 21 bytes give a width of 21. Labels all
                ' shorter than 16 bytes keep the width at 16.
                If TypeOf (Val) Is String Then
                    ' Material notes indicate min string length of 16 desired
                    For i As Integer = 0 To MyValues.Length - 1
                        If dimension >= 1 Then
                            For j As Integer = 0 To CType(MyValues(i), Array).GetLength(0) - 1
                                If GetEncodedBytes(MyValues(i)(j).ToString).Length > maxStringLength Then
                                    maxStringLength = GetEncodedBytes(MyValues(i)(j).ToString).Length
                                End If
                            Next
                        Else
                            If GetEncodedBytes(MyValues(i).ToString).Length > maxStringLength Then
                                maxStringLength = GetEncodedBytes(MyValues(i).ToString).Length
                            End If
                        End If
                    Next
                    Return 255
                ElseIf TypeOf (Val) Is Byte OrElse TypeOf (Val) Is SByte Then
                    Return 1
                ElseIf TypeOf (Val) Is Int16 OrElse TypeOf (Val) Is UInt16 Then
                    Return 2
                ElseIf TypeOf (Val) Is Single Then
                    Return 4
                Else
                    Throw New Exception("UNKNOWN TYPE ENCOUNTERED WHEN SAVING C3D FILE")
                End If
            End If
        End Function
        ''' <summary>
        ''' Writes the record in the layout the reading constructor parses. The offset counts 2
        ''' bytes for itself, 1 for the element size, 1 for the dimension count, one per dimension,
        ''' the data, 1 for the description length and the description. That is where the constant 5
        ''' comes from.
        ''' </summary>
        Public Sub Save(ByRef outStream As Stream)
            outStream.WriteByte(GetEncodedBytesLength(MyName, MyIsLocked))
            outStream.WriteByte(MyGroupID)
            SaveString(outStream, MyName, 0)

            Dim maxStringLength As Integer
            Dim ObjectSize As Byte = GetObjectSizeInBytes(maxStringLength)
            If ObjectSize = 255 Then
                ' String records carry one more dimension than MyDimensionCount. Example: 30
                ' labels of width 16 with an empty description give 1 + 1 + 480 + 0 + 5 = 487.
                C3DConstants.SaveUInt16(outStream, MyDimensionCount + 1 + ElementCount * maxStringLength + GetEncodedBytesLength(MyDescription) + 5)
                outStream.WriteByte(&HFF)

                ' WRITE DIMENSIONS
                outStream.WriteByte(Convert.ToByte(MyDimensionCount + 1))
                ' A parameter with no values writes the sizes read from the file, which for
                ' strings still include the width.
                If MyValues.Length = 0 Then
                    For i As Integer = 0 To MyDimensionSizes.Length - 1
                        outStream.WriteByte(MyDimensionSizes(i))
                    Next
                Else
                    ' Dimension bytes are written fastest first, matching the read: width, then
                    ' the inner list length, then the outer count. Convert.ToByte throws if any of
                    ' these exceeds 255.
                    outStream.WriteByte(Convert.ToByte(maxStringLength))
                    If MyDimensionCount >= 2 Then
                        outStream.WriteByte(Convert.ToByte(If(MyValues.Length > 0, CType(MyValues(0), Array).GetLength(0), MyDimensionSizes(1))))
                    End If
                    If MyDimensionCount >= 1 Then
                        outStream.WriteByte(Convert.ToByte(MyValues.Length))
                    End If
                End If

                ' Every string is padded to maxStringLength, so each takes exactly the written
                ' width and the data matches ElementCount times width in the offset.
                For i As Integer = 0 To MyValues.Length - 1
                    If MyDimensionCount = 2 Then
                        Dim StrArray() As String = CType(MyValues(i), String())
                        For j As Integer = 0 To StrArray.Length - 1
                            SaveString(outStream, StrArray(j), maxStringLength)
                        Next
                    Else
                        SaveString(outStream, MyValues(i).ToString, maxStringLength)
                    End If
                Next
            Else
                ' The numeric offset uses the same count with MyDimensionCount size bytes.
                ' Example: 10 arrays of 3 Singles with a 4-byte description give 2 + 120 + 4 + 5 =
                ' 131.
                C3DConstants.SaveUInt16(outStream, MyDimensionCount + _
                                                ElementCount * ObjectSize + _
                                                GetEncodedBytesLength(MyDescription) + 5)
                outStream.WriteByte(ObjectSize)
                outStream.WriteByte(Convert.ToByte(MyDimensionCount))
                If MyValues.Length = 0 Then
                    For i As Integer = 0 To MyDimensionSizes.Length - 1
                        outStream.WriteByte(MyDimensionSizes(i))
                    Next
                Else
                    ' Sizes are written first dimension first. For three dimensions that is the
                    ' inner array's second length, then its first, then the outer count, reversing
                    ' the shape built when reading.
                    If MyDimensionCount >= 3 Then
                        outStream.WriteByte(Convert.ToByte(CType(MyValues(0), Array).GetLength(1)))
                    End If
                    If MyDimensionCount >= 2 Then
                        outStream.WriteByte(Convert.ToByte(CType(MyValues(0), Array).GetLength(0)))
                    End If
                    If MyDimensionCount >= 1 Then
                        outStream.WriteByte(Convert.ToByte(MyValues.Length))
                    End If
                End If

                ' Values are written in the order they were read, with the innermost array index
                ' varying fastest.
                For i As Integer = 0 To MyValues.Length - 1
                    If MyDimensionCount >= 2 Then

                        For j As Integer = 0 To CType(MyValues(0), Array).GetLength(0) - 1
                            If MyDimensionCount >= 3 Then
                                For k As Integer = 0 To CType(MyValues(0), Array).GetLength(1) - 1
                                    ' Single bytes are written directly. Wider values go through
                                    ' BitConverter.GetBytes on the boxed value, resolved at run
                                    ' time by its type, keeping ObjectSize bytes. Floats are
                                    ' therefore written in BitConverter's byte order, not
                                    ' converted back to DEC or MIPS.
                                    If ObjectSize = 1 Then
                                        outStream.WriteByte(CType(MyValues(i), Byte(,))(j, k))
                                    Else
                                        outStream.Write(BitConverter.GetBytes(CType(MyValues(i), Array)(j, k)), 0, ObjectSize)
                                    End If
                                Next
                            Else
                                If ObjectSize = 1 Then
                                    outStream.WriteByte(CType(MyValues(i), Byte())(j))
                                Else
                                    outStream.Write(BitConverter.GetBytes(CType(MyValues(i), Array)(j)), 0, ObjectSize)
                                End If
                            End If
                        Next
                    Else
                        ' Masking with 255 turns a negative SByte into its two's-complement byte,
                        ' so -56 is written as 200.
                        If ObjectSize = 1 Then
                            outStream.WriteByte(CByte(MyValues(i) And 255))
                        Else
                            outStream.Write(BitConverter.GetBytes(MyValues(i)), 0, ObjectSize)
                        End If
                    End If
                Next

            End If

            ' WRITE DESCRIPTION
            outStream.WriteByte(GetEncodedBytesLength(MyDescription))
            SaveString(outStream, MyDescription, 0)
        End Sub
        Public ReadOnly Property Name() As String
            Get
                Return MyName
            End Get
        End Property
        Public ReadOnly Property GroupID() As Byte
            Get
                Return MyGroupID
            End Get
        End Property
        ''' <summary>
        ''' Length of the outer value array only: a parameter holding 10 arrays of 3 reports 10.
        ''' </summary>
        Public ReadOnly Property Length() As Integer
            Get
                Return MyValues.Length
            End Get
        End Property
        ''' <summary>
        ''' Total number of stored elements, used for the record size in Save. It is the outer count
        ''' times the size of the first inner array, so 10 arrays of 3 give 30. The result holds
        ''' only when all inner arrays share the first one's size.
        ''' </summary>
        Public ReadOnly Property ElementCount() As Integer
            Get
                If MyValues.Length = 0 Then
                    Return 0
                ElseIf TypeOf (MyValues(0)) Is Array Then
                    Return MyValues.Length * CType(MyValues(0), Array).Length
                Else
                    Return MyValues.Length
                End If
            End Get
        End Property
        ''' <summary>
        ''' Returns the element at index of the outer array, or Nothing when index is out of range.
        ''' Every call, hit or miss, marks the parameter as read.
        ''' </summary>
        Public ReadOnly Property Value(Optional index As Integer = 0) As Object
            Get
                MyHasBeenRead = True
                If index >= 0 AndAlso index < MyValues.Length Then
                    Return MyValues(index)
                Else
                    Return Nothing
                End If
            End Get
        End Property
        Public ReadOnly Property Read() As Boolean
            Get
                Return MyHasBeenRead
            End Get
        End Property

        Public Overrides Function ToString() As String
            If MyValues.Count > 0 Then
                If MyDimensionCount <> 0 Then
                    Return C3DConstants.ObjectArrayToString(MyValues)
                Else
                    Return MyValues(0).ToString
                End If
            Else
                Return "?"
            End If
        End Function
        ''' <summary>
        ''' Lets Array.IndexOf on a parameter array match a String against the name.
        ''' </summary>
        Public Overloads Overrides Function Equals(obj As Object) As Boolean
            If TypeOf (obj) Is String Then
                Return CStr(obj) = MyName
            Else
                Return obj Is Me
            End If
        End Function
        ''' <summary>
        ''' A negative index makes the parameter a single value of dimension 0 and drops earlier
        ''' values. Otherwise the value is stored at index, growing the array and leaving skipped
        ''' slots as Nothing: index 3 on an empty parameter gives 4 slots. Only the first indexed
        ''' value sets the dimension count, 1 for a scalar and 1 plus the rank for an array.
        ''' </summary>
        Public Sub SetParameterValue(ByRef newValue As Object, Optional index As Integer = -1)
            If index < 0 Then
                ReDim MyValues(0)
                MyValues(0) = newValue
                MyDimensionCount = 0
            Else
                If MyValues.Length = 0 Then
                    MyDimensionCount = 1 + If(TypeOf (newValue) Is Array, CType(newValue, Array).Rank, 0)
                End If
                If MyValues.Length <= index Then
                    ReDim Preserve MyValues(index)
                End If
                MyValues(index) = newValue
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Path used by Save. The constructor sets it only when the file exists, and SaveAs replaces
    ''' it.
    ''' </summary>
    Private MyFilePath As String = ""
    Private MySubjects() As C3DSubject = {}
    Private MyEvents() As C3DEvent = {}
    Private MyTrajectories() As C3DTrajectory = {}
    Private MyAnalogChannels() As C3DAnalogChannel = {}
    Private MyContexts() As C3DContext = {}
    Private MyParameters() As C3DParameter = {}
    Private MyForcePlates() As C3DForcePlate = {}
    Private MyTypeGroups() As C3DTypeGroup = {}
    Private MyMovieDelays As New List(Of Single)
    Private MyMovieIDs As New List(Of String)
    Private MyVideoRate As Single = 0
    Private MyVideoScale As Single = 1
    Private MyGeneralAnalogScale As Single = 1
    Private MyAnalogToVideoRatio As Integer = 0
    Private MyStartFrame As Integer = 0
    Private MyEndFrame As Integer = 0
    Private MyUsesPrefixes As Boolean = False
    Private MyIsStatic As Boolean = False
    Private MyAnalogFormat As EC3DAnalogFormats
    ''' <summary>
    ''' Placeholders the lookup methods return instead of Nothing when a name or index is not found.
    ''' Each is built with index -1 and this file as owner.
    ''' </summary>
    Private MyInvalidSubject As New C3DSubject(-1, Me)
    Private MyInvalidTrajectory As New C3DTrajectory(-1, Me)
    Private MyInvalidAnalogChannel As New C3DAnalogChannel(-1, Me)
    Private MyInvalidEvent As New C3DEvent(-1, Me)
    Private MyInvalidParameter As New C3DParameter(-1, Me)
    Private MyInvalidContext As New C3DContext(-1, Me)
    Private MyInvalidForceplate As New C3DForcePlate(-1, Me)
    Private MyInvalidPARAM As New C3D_PARAM

    ''' <summary>
    ''' TRIAL camera rate and video rate divider, kept after the constructor checks them against the
    ''' header rate.
    ''' </summary>
    Private MyCameraRate As Double
    Private MyVideoRateDivider As Integer
    ''' <summary>
    ''' Bytes in one frame of the data section, computed by the constructor.
    ''' </summary>
    Private MyBytesPerFrame As Integer

    Public ReadOnly Property FilePath As String
        Get
            Return MyFilePath
        End Get
    End Property
    Public ReadOnly Property FileName As String
        Get
            Return System.IO.Path.GetFileName(MyFilePath)
        End Get
    End Property
    Public ReadOnly Property IsValid As Boolean
        Get
            Return MyFileIsValid
        End Get
    End Property
    Public ReadOnly Property ErrorMessage As String
        Get
            Return MyErrorMessage
        End Get
    End Property
    Public ReadOnly Property AnalogToVideoRatio As Integer
        Get
            Return MyAnalogToVideoRatio
        End Get
    End Property
    Public ReadOnly Property SubjectCount As Integer
        Get
            Return MySubjects.Length
        End Get
    End Property
    Public ReadOnly Property SubjectNames As String
        Get
            Dim names As String = ""
            For Each subj As C3DSubject In MySubjects
                If names.Length > 0 Then
                    names &= ", "
                End If
                names &= subj.Name
            Next
            Return names
        End Get
    End Property
    Public ReadOnly Property EventCount As Integer
        Get
            Return MyEvents.Length
        End Get
    End Property
    Public ReadOnly Property TrajectoryCount As Integer
        Get
            Return MyTrajectories.Length
        End Get
    End Property
    Public ReadOnly Property AnalogChannelCount As Integer
        Get
            Return MyAnalogChannels.Length
        End Get
    End Property
    Public ReadOnly Property ContextCount As Integer
        Get
            Return MyContexts.Length
        End Get
    End Property
    Public ReadOnly Property ParameterCount As Integer
        Get
            Return MyParameters.Length
        End Get
    End Property
    Public ReadOnly Property ForceplateCount As Integer
        Get
            Return MyForcePlates.Length
        End Get
    End Property
    Public ReadOnly Property StartFrame As Integer
        Get
            Return MyStartFrame
        End Get
    End Property
    Public ReadOnly Property EndFrame As Integer
        Get
            Return MyEndFrame
        End Get
    End Property
    Public ReadOnly Property VideoRate As Single
        Get
            Return MyVideoRate
        End Get
    End Property
    Friend ReadOnly Property BytesPerFrame As Integer
        Get
            Return MyBytesPerFrame
        End Get
    End Property
    Friend ReadOnly Property UsesPrefixes As Boolean
        Get
            Return MyUsesPrefixes
        End Get
    End Property
    Friend ReadOnly Property IsStatic As Boolean
        Get
            Return MyIsStatic
        End Get
    End Property
    Friend ReadOnly Property VideoScale As Single
        Get
            Return MyVideoScale
        End Get
    End Property
    Friend ReadOnly Property GeneralAnalogScale As Single
        Get
            Return MyGeneralAnalogScale
        End Get
    End Property
    Friend ReadOnly Property AnalogFormat As EC3DAnalogFormats
        Get
            Return MyAnalogFormat
        End Get
    End Property
    Friend ReadOnly Property UsesFloatingPoint As Boolean
        Get
            ' A negative header scale marks point data stored as floats, and only the sign is
            ' tested. Save always writes the scale negated.
            Return MyVideoScale < 0.0
        End Get
    End Property
    ''' <summary>
    ''' Adds the provided value to a specified group and parameter combination
    ''' </summary>
    ''' <param name="groupName">The group name the parameter belongs to</param>
    ''' <param name="paramName">The name of the parameter for which to add the value</param>
    ''' <param name="value">The value to be added</param>
    ''' <returns>Returns the newly added value's index</returns>
    ''' <remarks>
    ''' This method is identical to SetParameterValue(), with the exception that
    ''' even if a group's parameter is already in the file, this function will
    ''' still add the provided value instead of replacing the existing, regardless
    ''' of whether it is an N-dimensional array.
    ''' </remarks>
    Public Function AddParameterValue(groupName As String, paramName As String, ByRef value As Object) As Integer
        ' Appends by using the current outer length as the index: a parameter with 5 values gets
        ' the new one at index 5, and 5 is returned. A missing parameter has length 0, so the
        ' value goes to index 0 and the parameter becomes a one-dimensional list.
        Dim len As Integer = GetParameterLength(groupName, paramName)
        SetParameterValue(groupName, paramName, value, len)
        Return len
    End Function
    ''' <summary>
    ''' Sets a parameter value in this C3D File
    ''' </summary>
    ''' <param name="groupName">The name of the group this parameter belongs to (e.g. TRIAL, POINT, etc.)</param>
    ''' <param name="paramName">The name of the parameter to be set.</param>
    ''' <param name="value">The new value to be assigned to the parameter.  This can be a non-array object,
    ''' an N-dimensional array, or a dynamic array</param>
    ''' <param name="index">If this is an N-dimensional array, the index parameter can be used to specify
    ''' a specific element to be assigned a value.  If this is not provided, the entire array will be
    ''' replaced with the provided value, overwriting any previous values.  In order to add a new element
    ''' to the end of a dynamic array, simply provide the array's length as the index.</param>
    ''' <remarks>
    ''' When a parameter's value array is empty, index values are ignored and the provided value array
    ''' will be stored directly in the parameter.  If there are already values present in the array,
    ''' the index parameter can be used to step through dimensions of the parameter.  Let x be the index
    ''' parameter and DimSizes() be the sizes of the parameter's dimensions.  The parameter will be stepped
    ''' through as follows:
    ''' 
    ''' DimSizes(0)*DimSizes(1)*... -1
    ''' .
    ''' .
    ''' .
    ''' DimSize(0)*(DimSize(1)*(DimSize(2)*(x\DimSize(3)) + (x\DimSize(2))%DimSize(2)) + (x\DimSize(1))%DimSize(1)) + x%DimSize(0)
    ''' .
    ''' .
    ''' .
    ''' DimSize(0)*(DimSize(1)*(DimSize(2)*2 + 1) + 1) + 0
    ''' DimSize(0)*(DimSize(1)*(DimSize(2)*2 + 0) + 1)
    ''' DimSize(0)*(DimSize(1)*(DimSize(2)*1 + 1) + 0)
    ''' DimSize(0)*(DimSize(1)*(DimSize(2)*1 + 0) + 0)
    ''' DimSize(0)*(DimSize(1)*(DimSize(2)*0 + 1) + 0)
    ''' DimSize(0)*(DimSize(1)*(DimSize(2)*0 + 0) + 0)
    ''' </remarks>
    Public Sub SetParameterValue(groupName As String, paramName As String, ByRef value As Object, Optional index As Integer = -1)
        ' WORKAROUND FOR AUTOMATIC INT TYPING
        If TypeOf (value) Is Integer Then
            ' Integer and Double values are narrowed because Save can size only Byte, SByte,
            ' 16-bit integer, Single and String values. An Integer count such as an array length
            ' becomes a Short, and CShort throws OverflowException above 32767.
            value = CShort(value)
        ElseIf TypeOf (value) Is Double Then
            value = CSng(value)
        End If

        ' Find out the max ID on groups
        Dim maxID As Byte = 0
        ' One pass both finds the named group and tracks the highest ID, so a new group gets the
        ' maximum plus one: with IDs 1 to 5 present, the new group gets 6.
        For Each G As C3D_GROUP In MyC3DGroups
            If G.Name = groupName Then
                G.SetParameterValue(paramName, value, index)
                Return
            ElseIf G.ID > maxID Then
                maxID = G.ID
            End If
        Next
        ReDim Preserve MyC3DGroups(MyC3DGroups.Length)
        MyC3DGroups(MyC3DGroups.Length - 1) = New C3D_GROUP(groupName, maxID + 1)
        MyC3DGroups(MyC3DGroups.Length - 1).SetParameterValue(paramName, value, index)
    End Sub
    ''' <summary>
    ''' Returns the size of a specified group parameter
    ''' </summary>
    ''' <param name="groupName">The name of the group the desired parameter belongs to</param>
    ''' <param name="paramName">The name of the desired parameter</param>
    ''' <returns>Returns the length of the parameter's base array.  Element counts of each
    ''' individual value in __2D+ parameters is not factored, i.e. parameters that are
    ''' described as arrays of "dimension size" includes total length/element count.</returns>
    Public Function GetParameterLength(groupName As String, paramName As String) As Integer
        ' Array.IndexOf matches by name through the Equals overrides of C3D_GROUP and C3D_PARAM. A
        ' missing group or parameter gives 0.
        Dim GroupIndex As Integer = Array.IndexOf(MyC3DGroups, groupName)
        If GroupIndex >= 0 Then
            Dim ParamIndex As Integer = Array.IndexOf(MyC3DGroups(GroupIndex).MyC3DParams, paramName)
            If ParamIndex >= 0 Then
                Return MyC3DGroups(GroupIndex).MyC3DParams(ParamIndex).Length
            End If
        End If
        Return 0
    End Function
    ''' <summary>
    ''' Returns the specified value stored in a given group and paramter in this C3D file.
    ''' </summary>
    ''' <param name="groupName">The name of the group this parameter belongs to (e.g. TRIAL, POINT, etc.)</param>
    ''' <param name="paramName">The name of the parameter for which the value will be returned.</param>
    ''' <param name="index">The index of the value to be returned, if the parameter contains an array and a 
    ''' specific element is desired.</param>
    ''' <param name="defaultValue">The value to be returned if the parameter cannot be found or the
    ''' specified index is out of range</param>
    ''' <returns>Returns the value stored in the parameter, or the default value if it does not exist</returns>
    ''' <remarks>All C3D arrays are stored as 1-dimensional arrays, regardless of the actual dimension.  To 
    ''' find the index for an N-dimensional array, the equation in the remarks of the SetParameterValue() 
    ''' method can be used to create a single index variable to access all elements.</remarks>
    Public Function GetParameterValue(groupName As String, paramName As String, index As Integer, defaultValue As Object) As Object
        ' The lookup goes group, then parameter, then index. It returns defaultValue on any miss
        ' or when the stored element is Nothing.
        Dim GroupIndex As Integer = Array.IndexOf(MyC3DGroups, groupName)

        ' Get GROUP_DEFINITION based on groupName
        If GroupIndex >= 0 Then
            ' Get PARAM_DEFINITION based on paramName
            Dim ParamIndex As Integer = Array.IndexOf(MyC3DGroups(GroupIndex).MyC3DParams, paramName)
            If ParamIndex >= 0 Then
                ' Get VALUE based on index
                If index >= MyC3DGroups(GroupIndex).MyC3DParams(ParamIndex).Length Then
                    ' An index past this parameter's length continues into the next numbered
                    ' parameter, mirroring C3D_GROUP.SetParameterValue. Example: LABELS with 255
                    ' entries and index 260 asks LABELS2 for index 5.
                    index -= MyC3DGroups(GroupIndex).MyC3DParams(ParamIndex).Length
                    ' A name with no trailing digit counts as number 1, so the next name tried has
                    ' 2 appended.
                    If Not Char.IsDigit(paramName(paramName.Length - 1)) Then
                        paramName = paramName & "1"
                    End If
                    ' Finds where the trailing digits start, so "LABELS12" continues in
                    ' "LABELS13". The recursion ends when a numbered parameter is missing, which
                    ' returns defaultValue.
                    Dim k As Integer = paramName.Length
                    While Char.IsDigit(paramName(k - 1))
                        k -= 1
                    End While
                    Return GetParameterValue(groupName, paramName.Substring(0, k) & (Integer.Parse(paramName.Substring(k)) + 1).ToString, index, defaultValue)
                Else
                    Dim ret As Object = MyC3DGroups(GroupIndex).MyC3DParams(ParamIndex).Value(index)
                    Return If(ret Is Nothing, defaultValue, ret)
                End If
            End If
        End If

        Return defaultValue
    End Function
    ''' <summary>
    ''' Function returns an array of indices whose forceplate data can be accessed through the 
    ''' GetParameterValue() and SetParameterValue() functions if it exists for a particular 
    ''' forceplate index.
    ''' </summary>
    ''' <param name="index">Index of the forceplate for which the array of data indices will be returned</param>
    ''' <returns>Returns array of valid combinations in FORCE_PLATFORM.CORNERS array 
    ''' for the given forceplate</returns>
    Friend Function GetIndicesForPlate(index As Integer) As Integer()
        ' Forceplates are organized in FORCE_PLATFORM:CHANNEL.  FORCE_PLATFORM:CORNERS
        ' stores which channel has which data type
        Dim size As Integer
        ' This plate's entries in FORCE_PLATFORM:CHANNEL start after those of all earlier plates:
        ' 8 for a plate of type 3 and 6 for any other. Example: types 2, 3, 2 and index 2 give a
        ' start of 14 and return entries 14 to 19. Missing entries come back as -1.
        Dim ind As Integer = 0
        For i As Integer = 0 To index - 1
            If Me.MyForcePlates(i).PlateType = 3 Then
                ind += 8
            Else
                ind += 6
            End If
        Next
        size = 6
        If Me.MyForcePlates(index).PlateType = 3 Then
            size = 8
        End If
        Dim ret(size - 1) As Integer
        For i As Integer = ind To ind + size - 1
            ret(i - ind) = CInt(GetParameterValue("FORCE_PLATFORM", "CHANNEL", i, -1))
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Replaces arr with a new array of the prototype's runtime type. Its size is the USED
    ''' parameter of the prototype's group (0 when absent), and each slot is filled by
    ''' item.Clone(i).
    ''' </summary>
    Private Sub ReadGroup(ByRef arr As System.Array, ByRef item As C3DBase)
        arr = Array.CreateInstance(item.GetType(), CInt(GetParameterValue(item.GroupName(), "USED", 0, 0)))
        For i As Integer = 0 To arr.GetLength(0) - 1
            arr(i) = item.Clone(i)
        Next
    End Sub
    ''' <summary>
    ''' Decodes a 4-byte float at index. PC bytes are used as they are. DEC and MIPS bytes are first
    ''' reordered into PC layout and written back into data at the same place, so an offset must be
    ''' decoded only once.
    ''' </summary>
    Friend Shared Function ToSingle(ByRef data() As Byte, index As Integer) As Single
        If MyDataFormat <> EC3DDataFormats.PC Then
            Dim EndianOrder() As SByte = {2, 3, 0, 1}       ' DEC Order
            Dim orderReversed() As SByte = {3, 2, 1, 0}     ' MIPS Order
            Dim indArray() As SByte = If(MyDataFormat = EC3DDataFormats.DEC, EndianOrder, orderReversed)

            Dim byteArr(3) As Byte
            For i As Integer = 0 To 3
                ' DEC order sends file bytes 0, 1, 2 and 3 to positions 2, 3, 0 and 1; MIPS
                ' reverses all four.
                byteArr(indArray(i)) = data(index + i)
            Next

            ' PREVENT FROM GENERATING NEGATIVE INFINITY VALUES
            If MyDataFormat = EC3DDataFormats.DEC Then
                ' All-zero bytes are left alone, so zero stays zero. Otherwise the top byte is
                ' lowered by one, which for ordinary values lowers the IEEE exponent by 2 and
                ' divides the value by 4. A top byte of 0 wraps to 255.
                If byteArr(0) <> 0 OrElse _
                    byteArr(1) <> 0 OrElse _
                    byteArr(2) <> 0 OrElse _
                    byteArr(3) <> 0 Then

                    If byteArr(3) = 0 Then
                        byteArr(3) = 255
                    Else
                        byteArr(3) -= 1
                    End If

                End If
            End If

            For i As Integer = 0 To 3
                data(index + i) = byteArr(i)
            Next
        End If
        Return BitConverter.ToSingle(data, index)
    End Function
    ''' <summary>
    ''' Loads and parses a whole file. Exceptions inside are caught, leaving IsValid False and
    ''' ErrorMessage set instead of propagating. The order is fixed: header and processor type, then
    ''' groups and parameters, then the item arrays built from parameters, then checks against the
    ''' header, and finally the data offsets of trajectories and analog channels.
    ''' </summary>
    Public Sub New(ByVal filepath As String)
        Try
            ' MAKE SURE THE FILE HAS THE C3D EXTENSION
            filepath = Path.ChangeExtension(filepath, ".c3d")
            If File.Exists(filepath) Then
                MyFilePath = filepath
                Dim fs As FileStream = File.OpenRead(MyFilePath)
                ' The whole file is read into memory with one Read call.
                ReDim MyC3DData(fs.Length - 1)
                fs.Read(MyC3DData, 0, MyC3DData.Length)
                fs.Close()
            Else
                Throw New Exception("File does not exist!")
            End If

            ' ORGANIZE INFORMATION FROM HEADER

            ' REQUIRED BYTES 1 and 2 (Parameter section start and magic number)
            MyParamSectionStart = MyC3DData(0)
            ' A second byte other than 80 marks the file invalid and returns at once. This path
            ' sets no ErrorMessage, unlike failures caught below.
            Select Case MyC3DData(1)
                Case 80 ' ASCII "P"
                Case Else
                    MyC3DData = Nothing
                    MyFileIsValid = False
                    Exit Sub
            End Select

            ' FIND PARAMETER INDEX
            Dim index As Integer = (MyParamSectionStart - 1) * 512

            ' Blocks are 512 bytes and numbered from 1, so a start byte of 2 puts the parameter
            ' header at offset 512.
            If index >= MyC3DData.Length Then
                Throw New Exception("NO PARAMETER SECTION IN C3D FILE!")
            End If

            ' The fourth parameter-header byte selects the float layout. It must be set before the
            ' header floats below are decoded with ToSingle.
            Select Case MyC3DData(index + 3)
                Case 84 ' "T" For PC format
                    MyDataFormat = EC3DDataFormats.PC
                Case 85 ' "U" Digital Equipment Corp.
                    MyDataFormat = EC3DDataFormats.DEC
                Case 86 ' "V" MIPS PROCESSOR
                    MyDataFormat = EC3DDataFormats.MIPS
                Case Else
                    Throw New Exception("UNKNOWN DATA FORMAT - INVALID C3D FILE")
            End Select

            ' READ THROUGH REMAINING DATA
            Dim pointCount As UShort = BitConverter.ToUInt16(MyC3DData, 2)  '256
            Dim analogSamplesPerFrame As UShort = BitConverter.ToUInt16(MyC3DData, 4)      '257 data
            MyStartFrame = BitConverter.ToUInt16(MyC3DData, 6)
            MyEndFrame = BitConverter.ToUInt16(MyC3DData, 8)
            ' The scale at offset 12 and the rate at offset 20 are the header's only floats.
            MyVideoScale = ToSingle(MyC3DData, 12)                              '500
            Dim DataStart As UShort = BitConverter.ToUInt16(MyC3DData, 16)      '256
            MyAnalogToVideoRatio = BitConverter.ToInt16(MyC3DData, 18)
            MyVideoRate = ToSingle(MyC3DData, 20)

            ' PARAM HEADER
            MyParamHeaderID = BitConverter.ToInt16(MyC3DData, index)
            Dim PARAM_yet_unknown_byte As Byte = MyC3DData(index + 2)
            Dim PARAM_processor_type_constant As Byte = MyC3DData(index + 3)
            ' Skips the 4-byte parameter header to the first group or parameter record.
            index += 4

            ' Read the parameters
            Dim ParamList As New List(Of C3D_PARAM)
            ' Groups are stored in file order. GroupLengths first counts parameters per group ID
            ' and is later reused as a fill position per group slot.
            Dim CurrentGroupIndex As Integer = 0
            Dim GroupLengths(127) As Integer
            Array.Clear(GroupLengths, 0, 128)
            ' Records are read until one has ID byte 0 or index reaches the data section at block
            ' DataStart; with DataStart 11 the limit is offset 5120. Each constructor advances
            ' index past its own record.
            While MyC3DData(index + 1) <> 0 AndAlso index < 512 * (DataStart - 1)
                ' A group ID is a negative signed byte, so raw values of 128 and above mark groups
                ' and smaller ones mark parameters.
                If MyC3DData(index + 1) >= 128 Then     ' The ID is negative
                    Dim NewGroup As New C3DFile.C3D_GROUP(index, MyC3DData)
                    MyC3DGroups(CurrentGroupIndex) = NewGroup
                    CurrentGroupIndex += 1
                Else
                    Dim NewParam As New C3D_PARAM(index, MyC3DData)
                    ParamList.Add(NewParam)
                    ' Collecting parameters first lets each attach to its group wherever that
                    ' group's record appears.
                    GroupLengths(NewParam.GroupID) += 1
                End If
            End While
            ' Shrinks the 128 slots to the groups found; with none, the array becomes empty.
            ReDim Preserve MyC3DGroups(CurrentGroupIndex - 1)

            ' Sort the params
            Dim i, gl As Integer
            ' Sizes each group's parameter array from the count for its ID.
            For gl = 0 To MyC3DGroups.Length - 1
                ReDim MyC3DGroups(gl).MyC3DParams(GroupLengths(MyC3DGroups(gl).ID) - 1)
            Next
            Array.Clear(GroupLengths, 0, 128)
            ' Array.IndexOf with a Byte finds a group by ID through C3D_GROUP.Equals. Parameters
            ' whose ID has no group are dropped, and within a group parameters keep their file
            ' order.
            For Each p As C3D_PARAM In ParamList
                i = Array.IndexOf(MyC3DGroups, p.GroupID)
                If i >= 0 Then
                    MyC3DGroups(i).MyC3DParams(GroupLengths(i)) = p
                    GroupLengths(i) += 1
                End If
            Next

            ' Set some variables
            MyUsesPrefixes = (CInt(GetParameterValue("SUBJECTS", "USES_PREFIXES", 0, 0)) <> 0)
            ' Each prototype supplies only the element type and group. ReadGroup builds the items
            ' from that group's USED count.
            ReadGroup(MySubjects, New C3DSubject(0, Me))
            ReadGroup(MyContexts, New C3DContext(0, Me))
            ReadGroup(MyEvents, New C3DEvent(0, Me))
            ReadGroup(MyTrajectories, New C3DTrajectory(0, Me))
            ReadGroup(MyAnalogChannels, New C3DAnalogChannel(0, Me))
            ReadGroup(MyParameters, New C3DParameter(0, Me))
            ReadGroup(MyForcePlates, New C3DForcePlate(0, Me))

            ' READ TYPE GROUPS
            Dim n As Integer = GetParameterLength("POINT", "TYPE_GROUPS")
            ' Each TYPE_GROUPS entry is read as a string array. An entry not found leaves Nothing
            ' in its slot.
            ReDim MyTypeGroups(n - 1)
            For i = 0 To n - 1
                Dim typeGroupNames() As String = GetParameterValue("POINT", "TYPE_GROUPS", i, Nothing)
                If typeGroupNames IsNot Nothing Then
                    MyTypeGroups(i) = New C3DTypeGroup(typeGroupNames(1), typeGroupNames(0), Me)
                End If
            Next

            ' VALIDATE/CHECK SOME PARAMETERS
            Dim ActualStartF = CInt(GetParameterValue("TRIAL", "ACTUAL_START_FIELD", 0, MyStartFrame))
            Dim ActualStartB = CInt(GetParameterValue("TRIAL", "ACTUAL_START_FIELD", 1, 0))
            Dim ActualEndF = CInt(GetParameterValue("TRIAL", "ACTUAL_END_FIELD", 0, MyEndFrame))
            Dim ActualEndB = CInt(GetParameterValue("TRIAL", "ACTUAL_END_FIELD", 1, 0))
            ' Frame numbers are held in two words, low at index 0 and high at index 1. The header
            ' is compared with the low word only when the high word is 0. Missing parameters
            ' default to the header values, so the checks pass.
            If ActualStartB = 0 AndAlso ActualStartF <> MyStartFrame Then
                Throw New Exception("TRIAL:ACTUAL_START_FIELD parameter does not match the header")
            End If
            If ActualEndB = 0 AndAlso ActualEndF <> MyEndFrame Then
                Throw New Exception("TRIAL:ACTUAL_END_FIELD parameter does not match the header")
            End If
            ' Rebuilds the full frame numbers: low 10 and high 1 give 65546.
            MyStartFrame = (ActualStartB * 65536) + ActualStartF
            MyEndFrame = (ActualEndB * 65536) + ActualEndF
            Dim nframes As Integer = MyEndFrame - MyStartFrame + 1

            ' Not sure what these are for
            GetParameterValue("POINT", "FRAMES", 0, -1)
            ' The values from this call and the one before are discarded. Reading marks
            ' POINT:FRAMES and ANALOG:RATE as read, so SaveAsXML leaves them out.
            GetParameterValue("ANALOG", "RATE", 0, 0)

            MyIsStatic = GetParameterValue("SUBJECTS", "IS_STATIC", 0, 0) <> 0
            MyGeneralAnalogScale = CSng(GetParameterValue("ANALOG", "GEN_SCALE", 0, 1R))
            Dim vidScale As Single = CSng(GetParameterValue("POINT", "SCALE", 0, MyVideoScale))
            If vidScale <> MyVideoScale Then
                Throw New Exception("POINT:SCALE parameter does not match the header")
            End If
            Dim vidRate As Single = CSng(GetParameterValue("POINT", "RATE", 0, MyVideoRate))
            If vidRate <> MyVideoRate Then
                Throw New Exception("POINT:RATE parameter does not match the header")
            End If
            ' The camera rate defaults to the header rate and the divider to 1, so a file without
            ' these TRIAL parameters passes. With them, 200 divided by 2 must equal a header rate
            ' of 100.
            MyCameraRate = CSng(GetParameterValue("TRIAL", "CAMERA_RATE", 0, MyVideoRate))
            MyVideoRateDivider = CInt(GetParameterValue("TRIAL", "VIDEO_RATE_DIVIDER", 0, 1))
            If (MyCameraRate / MyVideoRateDivider) <> MyVideoRate Then
                Throw New Exception("TRIAL:CAMERA_RATE parameter does not match the header")
            End If
            Dim afstr As String = GetParameterValue("ANALOG", "FORMAT", 0, "SIGNED").ToString
            ' Only the exact text UNSIGNED selects unsigned analog data. Any other value, or none,
            ' means signed.
            MyAnalogFormat = If(afstr = "UNSIGNED", EC3DAnalogFormats.EC3D_UnsignedAnalog, EC3DAnalogFormats.EC3D_SignedAnalog)
            ' Values are 4-byte floats when the header scale is negative and 2-byte integers
            ' otherwise.
            Dim valueSize As Integer = If(UsesFloatingPoint, 4, 2)

            ' Each trajectory takes 4 values per frame and each analog channel one value per
            ' analog sample. Example: 10 trajectories, 2 channels, ratio 10 and floats give (40 +
            ' 20) * 4 = 240 bytes.
            MyBytesPerFrame = ((MyTrajectories.Length * 4) + (MyAnalogChannels.Length * MyAnalogToVideoRatio)) * valueSize

            Dim startidx As Integer = CInt(GetParameterValue("POINT", "DATA_START", 0, DataStart))
            If startidx <> DataStart Then
                Throw New Exception("POINT:DATA_START value does not match the header information")
            End If

            If DataStart < 0 Then
                Exit Sub
            End If
            ' Offsets within the first frame: trajectories come first at 4 values each, then each
            ' analog channel's run of AnalogToVideoRatio values. Example: data block 11 with
            ' floats puts the first trajectory at 5120 and the second at 5136.
            index = 512 * (DataStart - 1)
            For Each traj As C3DTrajectory In MyTrajectories
                traj.DataStartIndex = index
                index += (valueSize * 4)
            Next
            For Each achan As C3DAnalogChannel In MyAnalogChannels
                achan.DataStartIndex = index
                index += (valueSize * MyAnalogToVideoRatio)
            Next

        Catch ex As Exception
            ' Loading failures end here, and members filled so far keep their values.
            MyFileIsValid = False
            MyErrorMessage = "Error reading C3D file: " & MyFilePath & vbCrLf & vbCrLf & ex.Message
        End Try
    End Sub
    ''' <summary>
    ''' Changes FilePath for later saves too and forces the .c3d extension.
    ''' </summary>
    Public Function SaveAs(FilePath As String) As Boolean
        MyFilePath = Path.ChangeExtension(FilePath, ".c3d")
        Return Save()
    End Function
    ''' <summary>
    ''' Writes three 512-byte-aligned parts: the header block, the parameter section and the data
    ''' frames. The parameter section is first written to memory only to learn its size, which fixes
    ''' the data start block stored in POINT:DATA_START and in the header. Returns False on any
    ''' failure, also making IsValid False.
    ''' </summary>
    Public Function Save() As Boolean
        Dim outFile As FileStream = Nothing
        Try
            ' SET (OR ADD) THESE PARAMETERS BEFORE MEASURING; DATA_START KEEPS ITS SIZE WHEN ITS VALUE IS SET BELOW
            SetParameterValue("POINT", "DATA_START", 0)
            ' The counts come from the arrays held, so items added or removed since loading are
            ' reflected. SetParameterValue stores these Integer lengths as Short.
            SetParameterValue("POINT", "USED", MyTrajectories.Length)
            SetParameterValue("ANALOG", "USED", MyAnalogChannels.Length)
            SetParameterValue("EVENT", "USED", MyEvents.Length)
            ' A negative scale marks float data, matching how frames are written.
            SetParameterValue("POINT", "SCALE", -Math.Abs(MyVideoScale))    ' DATA IS ALWAYS WRITTEN AS FLOATS

            ' TEMPORARILY WRITE ALL C3D_GROUPS TO THE STREAM
            Dim ms As New MemoryStream()
            For Each Group As C3D_GROUP In MyC3DGroups
                Group.Save(ms)
            Next
            ' Example: 1020 bytes of groups plus the 4-byte header fill exactly 2 blocks, giving
            ' 4: header in block 1, parameters in blocks 2 and 3, data from block 4. A 1021-byte
            ' section would need a third parameter block and give 5.
            Dim ParamBlocks As UInt16 = 2 + ((ms.Length + 4) \ 512)   ' ALLOTTED SPACE FOR PARAMETER SECTION AND ITS 4-BYTE HEADER
            If (ms.Length + 4) Mod 512 > 0 Then
                ParamBlocks += 1          ' ADD IN PARTIAL BLOCK FULL OF JUNK
            End If
            SetParameterValue("POINT", "DATA_START", ParamBlocks)

            ' PERFORM ACTUAL WRTE OF C3D FILE
            outFile = File.Create(MyFilePath)
            ' The header block holds the parameter start block as read, the P byte, the point
            ' count, total analog samples per frame, the first and last frame, a zero word, the
            ' negated scale, the data start block, the analog-to-video ratio and the rate.
            outFile.WriteByte(MyParamSectionStart)
            outFile.WriteByte(&H50)        ' WRITE MAGIC NUMBER 'P'
            C3DConstants.SaveUInt16(outFile, MyTrajectories.Length)
            ' Total analog samples per frame: ratio 10 with 4 channels gives 40.
            C3DConstants.SaveUInt16(outFile, MyAnalogToVideoRatio * MyAnalogChannels.Length)
            C3DConstants.SaveUInt16(outFile, MyStartFrame)
            C3DConstants.SaveUInt16(outFile, MyEndFrame)
            C3DConstants.SaveUInt16(outFile, 0)
            outFile.Write(BitConverter.GetBytes(-Math.Abs(MyVideoScale)), 0, 4)
            C3DConstants.SaveUInt16(outFile, ParamBlocks)
            C3DConstants.SaveUInt16(outFile, MyAnalogToVideoRatio)
            outFile.Write(BitConverter.GetBytes(MyVideoRate), 0, 4)

            ' SAVE SIGNIFICANT INTEGER VALUE 12345 INTO PROPER LOCATION
            '   (NEED TO REMEMBER TO DO THIS EACH TIME DATA IS READ/SAVED)
            outFile.Seek(298, SeekOrigin.Begin)                    ' MOVE TO APPROPRIATE LOCATION
            ' Puts a 2-byte constant at offset 298 of the header block before padding that block
            ' to 512 bytes.
            outFile.Write(BitConverter.GetBytes(C3D_VALNEBEX_KEY_AT_149), 0, 2)
            While outFile.Length Mod 512 <> 0
                outFile.WriteByte(0)
            End While
            ' The parameter header holds the ID word kept from loading, then the number of
            ' parameter blocks (ParamBlocks minus the header block and the one-based data start).
            ' It ends with T, the byte the constructor reads as PC format.
            C3DConstants.SaveUInt16(outFile, MyParamHeaderID)
            outFile.WriteByte(Convert.ToByte(ParamBlocks - 2))
            outFile.WriteByte(&H54)            ' MAGIC NUMBER ?? (not sure if always 'T')
            ' Groups are written again, now to the file, in the same order as when measured.
            For Each Group As C3D_GROUP In MyC3DGroups
                Group.Save(outFile)
            Next
            While outFile.Length Mod 512 <> 0
                outFile.WriteByte(0)
            End While

            ' STORE INFORMATION
            For f As Integer = MyStartFrame To MyEndFrame
                ' Each frame writes all trajectories, then all analog channels, the order the
                ' constructor assumes when assigning data offsets.
                For Each traj As C3DTrajectory In MyTrajectories
                    traj.WriteData(outFile, f)
                Next
                For Each achan As C3DAnalogChannel In MyAnalogChannels
                    achan.WriteData(outFile, f)
                Next
            Next

            ' Closed here on success. Finally closes again, and after a failure it closes the
            ' partly written file.
            outFile.Close()
            Return True
        Catch ex As Exception
            ' A write failure also turns IsValid False.
            MyFileIsValid = False
            MyErrorMessage = "Error writing C3D file: " & MyFilePath & vbCrLf & vbCrLf & ex.Message
            Return False
        Finally
            If outFile IsNot Nothing Then outFile.Close()
        End Try
    End Function
    ''' <summary>
    ''' Builds an element named Header with an Elements attribute holding the count, and lets each
    ''' item append its own XML to it. Each element of arr must be a C3DBase.
    ''' </summary>
    Private Function SaveArrayAsXML(ByRef arr As Array, Header As String) As XElement
        ' WRITES XML SEGMENT OF C3DBase ITEMS IN ARRAY "arr" NAMED "Header", RETURNING THE SAVED XE TO THE CALLER

        SaveArrayAsXML = New XElement(Header)
        SaveArrayAsXML.@Elements = arr.Length
        For i As Integer = 0 To arr.Length - 1
            Dim o As C3DBase = arr(i)
            o.AddXML(SaveArrayAsXML)
        Next
    End Function
    ''' <summary>
    ''' Returns an XML tree of the file: a root with rates and frame range, where AnalogRate is
    ''' video rate times ratio (100 and 10 give 1000), one section per item kind, and a GROUP per
    ''' group listing parameters never read through Value. Invalid files and any exception give an
    ''' INVALID element naming the source file instead.
    ''' </summary>
    Public Function SaveAsXML() As XElement
        Try
            If Not Me.MyFileIsValid Then
                Return New XElement(<INVALID SourceC3D=<%= Me.FileName %>/>)
            End If

            ' CREATE XML FILE
            Dim xeFile As New XElement(<XML3D SourceC3D=<%= Me.FileName %> VideoRate=<%= Me.MyVideoRate %> AnalogRate=<%= Me.MyVideoRate * Me.MyAnalogToVideoRatio %> StartFrame=<%= Me.MyStartFrame %> EndFrame=<%= Me.MyEndFrame %> IsStatic=<%= Me.MyIsStatic %>></XML3D>)

            xeFile.Add(Me.SaveArrayAsXML(Me.MySubjects, "Subjects"))
            xeFile.Add(Me.SaveArrayAsXML(Me.MyContexts, "Contexts"))
            xeFile.Add(Me.SaveArrayAsXML(Me.MyEvents, "Events"))
            xeFile.Add(Me.SaveArrayAsXML(Me.MyTrajectories, "Trajectories"))
            xeFile.Add(Me.SaveArrayAsXML(Me.MyAnalogChannels, "AnalogChannels"))
            xeFile.Add(Me.SaveArrayAsXML(Me.MyForcePlates, "ForcePlates"))
            xeFile.Add(Me.SaveArrayAsXML(Me.MyParameters, "Parameters"))

            ' Include Any Unread Parameters
            For Each group As C3D_GROUP In MyC3DGroups
                Dim xeGroup As New XElement("GROUP")
                xeGroup.@Name = group.Name
                If Not String.IsNullOrEmpty(group.Description) Then xeGroup.@Description = group.Description
                ' A group is added only when it has at least one unread parameter.
                Dim containsUnreadParam As Boolean = False
                For Each p As C3D_PARAM In group.MyC3DParams
                    If Not p.Read Then
                        p.SaveXML(xeGroup)
                        containsUnreadParam = True
                    End If
                Next
                If containsUnreadParam Then xeFile.Add(xeGroup)
            Next

            Return xeFile
        Catch ex As Exception
            Return New XElement(<INVALID SourceC3D=<%= Me.FileName %>/>)
        End Try
    End Function
    Public Function GetTrajectory(TrajectoryLabel As String) As C3DTrajectory
        ' Matching by label uses Array.IndexOf, so it depends on how C3DTrajectory compares itself
        ' with a String. A miss returns the placeholder with index -1, not Nothing.
        Dim i As Integer = Array.IndexOf(MyTrajectories, TrajectoryLabel)
        If i >= 0 Then
            Return MyTrajectories(i)
        End If
        Return MyInvalidTrajectory
    End Function
    Public Function GetTrajectory(TrajectoryIndex As Integer) As C3DTrajectory
        If TrajectoryIndex >= 0 AndAlso TrajectoryIndex < MyTrajectories.Length Then
            Return MyTrajectories(TrajectoryIndex)
        End If
        Return MyInvalidTrajectory
    End Function
    ''' <summary>
    ''' Replaces the trajectory with this label or appends a new one, and the new object receives
    ''' its position i in the array.
    ''' </summary>
    Public Sub SetTrajectory(TrajectoryLabel As String, Unit As String, startFrame As Integer, ByRef X() As Single, ByRef Y() As Single, ByRef Z() As Single, ByRef R() As Single)
        Dim i As Integer = Array.IndexOf(MyTrajectories, TrajectoryLabel)
        If i < 0 Then
            ReDim Preserve MyTrajectories(MyTrajectories.Count)
            i = MyTrajectories.Count - 1
        End If
        MyTrajectories(i) = New C3DTrajectory(TrajectoryLabel, Unit, i, Me, X, Y, Z, R)
    End Sub
    Public Function GetSubject(SubjectName As String) As C3DSubject
        Dim i As Integer = Array.IndexOf(MySubjects, SubjectName)
        If i >= 0 Then
            Return MySubjects(i)
        End If
        Return MyInvalidSubject
    End Function
    Public Function GetSubject(index As Integer) As C3DSubject
        If index >= 0 AndAlso index < MySubjects.Length Then
            Return MySubjects(index)
        End If
        Return MyInvalidSubject
    End Function
    Public Function GetContext(ContextName As String) As C3DContext
        Dim i As Integer = Array.IndexOf(MyContexts, ContextName)
        If i >= 0 Then
            Return MyContexts(i)
        End If
        Return MyInvalidContext
    End Function
    Public Function GetAnalogChannel(ChannelLabel As String) As C3DAnalogChannel
        Dim i As Integer = Array.IndexOf(MyAnalogChannels, ChannelLabel)
        If i >= 0 Then
            Return MyAnalogChannels(i)
        End If
        Return MyInvalidAnalogChannel
    End Function
    Public Function GetAnalogChannel(ChannelIndex As Integer) As C3DAnalogChannel
        If ChannelIndex >= 0 AndAlso ChannelIndex < MyAnalogChannels.Length Then
            Return MyAnalogChannels(ChannelIndex)
        End If
        Return MyInvalidAnalogChannel
    End Function
    ''' <summary>
    ''' An index out of range gives the placeholder force plate.
    ''' </summary>
    Public Function GetForceplate(index As Integer) As C3DForcePlate
        If index >= 0 AndAlso index < MyForcePlates.Length Then
            Return MyForcePlates(index)
        End If
        Return MyInvalidForceplate
    End Function
    ''' <summary>
    ''' Returns the first type group containing the label, or Nothing, unlike the lookups that
    ''' return placeholders.
    ''' </summary>
    Public Function GetTypeGroup(TrajectoryLabel As String) As C3DTypeGroup
        For i As Integer = 0 To MyTypeGroups.Length - 1
            If MyTypeGroups(i).Contains(TrajectoryLabel) Then
                Return MyTypeGroups(i)
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Finds a type group by unit. Failing that, a unit listed in C3DConstants.C3D_TYPEGROUPS_UNITS
    ''' gets a new type group built from its position in that list, appended so later calls find it
    ''' directly. Unknown units give Nothing.
    ''' </summary>
    Public Function GetTypeGroupFromUnit(Unit As String) As C3DTypeGroup
        For i As Integer = 0 To MyTypeGroups.Length - 1
            If MyTypeGroups(i).Unit = Unit Then
                Return MyTypeGroups(i)
            End If
        Next
        Dim j As Integer = Array.IndexOf(C3DConstants.C3D_TYPEGROUPS_UNITS, Unit)
        If j >= 0 Then
            ReDim Preserve MyTypeGroups(MyTypeGroups.Length)
            MyTypeGroups(MyTypeGroups.Length - 1) = New C3DTypeGroup(j, Me)
            Return MyTypeGroups(MyTypeGroups.Length - 1)
        End If

        Return Nothing
    End Function
    ''' <summary>
    ''' Events are sorted before indexing, so index counts in sorted order and can point at a
    ''' different event after AddEvent. An index out of range gives Nothing.
    ''' </summary>
    Public Function GetEvent(index As Integer) As C3DEvent
        Array.Sort(MyEvents)
        If index >= 0 AndAlso index < MyEvents.Length Then
            Return MyEvents(index)
        End If
        Return Nothing
    End Function
    Public Function AddEvent(ev As C3DAddEvent) As Boolean
        ' Duplicates are found with Array.IndexOf, so C3DEvent.Equals decides them against the
        ' C3DAddEvent passed. The array is sorted again after each addition.
        If Array.IndexOf(MyEvents, ev) < 0 Then
            ReDim Preserve MyEvents(MyEvents.Length)
            MyEvents(MyEvents.Length - 1) = New C3DEvent(Me, ev)
            Array.Sort(MyEvents)
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Collects, in sorted order, the times of all events of one type.
    ''' </summary>
    Public Function GetEvents(type As EC3DValnebexEventTypes) As Single()
        Array.Sort(MyEvents)
        Dim ret(MyEvents.Length - 1) As Single
        Dim j As Integer = 0
        For i As Integer = 0 To MyEvents.Length - 1
            If MyEvents(i).Type = type Then
                ret(j) = MyEvents(i).Time
                j += 1
            End If
        Next
        ' Trims the unused slots; with j = 0 the result is a zero-length array.
        ReDim Preserve ret(j - 1)
        Return ret
    End Function
    ''' <summary>
    ''' Returns start and end times as rows of a two-column array taken from the sorted events, with
    ''' the start in column 0 and the end in column 1.
    ''' </summary>
    Public Function GetEventPairs(startEvent As EC3DValnebexEventTypes, endEvent As EC3DValnebexEventTypes) As Single(,)
        Array.Sort(MyEvents)
        Dim TempArr(MyEvents.Length - 1, 1) As Single
        Dim prevEvType As EC3DValnebexEventTypes = endEvent
        Dim evCount As Integer = 0
        Dim evCountStarted As Boolean = False

        ' When both types are the same, each event closes the pair the previous one opened: times
        ' 1, 3 and 6 give (1, 3) and (3, 6).
        If startEvent = endEvent Then
            For i As Integer = 0 To MyEvents.Length - 1
                If MyEvents(i).Type = startEvent Then
                    If Not evCountStarted Then
                        TempArr(0, 0) = MyEvents(i).Time
                        evCountStarted = True
                    Else
                        TempArr(evCount, 1) = MyEvents(i).Time
                        TempArr(evCount + 1, 0) = MyEvents(i).Time
                        evCount += 1
                    End If
                End If
            Next
        Else
            For i As Integer = 0 To MyEvents.Length - 1
                ' With two types, starts and ends must alternate, and prevEvType begins as
                ' endEvent so the first start is accepted. Repeats are ignored: start 1, start 2,
                ' end 4, end 5, start 7 gives only (1, 4), and the unmatched start at 7 is
                ' dropped.
                If MyEvents(i).Type = startEvent AndAlso prevEvType = endEvent Then
                    TempArr(evCount, 0) = MyEvents(i).Time
                    prevEvType = startEvent
                ElseIf MyEvents(i).Type = endEvent AndAlso prevEvType = startEvent Then
                    TempArr(evCount, 1) = MyEvents(i).Time
                    prevEvType = endEvent
                    evCount += 1
                End If
            Next
        End If

        ' Copies only completed pairs, so no match gives an empty array.
        Dim RetArr(evCount - 1, 1) As Single
        For i As Integer = 0 To evCount - 1
            RetArr(i, 0) = TempArr(i, 0)
            RetArr(i, 1) = TempArr(i, 1)
        Next
        Return RetArr
    End Function

End Class
