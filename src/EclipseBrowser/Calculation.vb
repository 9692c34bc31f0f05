''' <summary>
''' Parses a textual formula into a tree of operations and variables, then evaluates that tree
''' against an EclipseItem. DecodeVariable strips whitespace and builds the tree, and the
''' CalcOperation constructor and Decode consume the shared ByRef string as they read it. Operators
''' chain strictly left to right with no precedence, so "a+b*c" becomes (a+b)*c. Each leaf is read
''' as either "param" or "group:param" and resolved through SearchBase.GetParameter when evaluated.
''' </summary>
Friend MustInherit Class CalcBase
    Friend MustOverride Function Calc(ByRef item As EclipseItem) As SType
    Protected Sub New()

    End Sub
    Friend Shared Function DecodeVariable(ByRef sb As SearchBase, ByRef var As String) As CalcBase
        ' Scanning from the end means removing a character never shifts the indices still to be
        ' visited, so "a + b" becomes "a+b".
        For i As Integer = var.Length - 1 To 0 Step -1
            If Char.IsWhiteSpace(var(i)) Then
                If i < var.Length - 1 Then
                    var = var.Substring(0, i) + var.Substring(i + 1)
                Else
                    var = var.Substring(0, i)
                End If
            End If
        Next
        Dim op As CalcBase = Nothing
        ' Each pass wraps the tree built so far as the left operand of the next operation, and
        ' stray brackets at this level are simply skipped.
        Do While Not String.IsNullOrEmpty(var)
            If (var(0) = "("c) OrElse (var(0) = ")"c) Then
                var = var.Substring(1)
            Else
                op = New CalcOperation(sb, var, op)
            End If
        Loop
        Return op
    End Function
    Protected Shared Function Decode(ByRef sb As SearchBase, ByRef var As String) As CalcBase
        If String.IsNullOrEmpty(var) Then Return Nothing
        If var(0) = "("c Then
            ' A group chains its operators up to its closing bracket, which is consumed.
            var = var.Substring(1)
            Dim op As CalcBase = Decode(sb, var)
            Do While Not String.IsNullOrEmpty(var) AndAlso var(0) <> ")"c
                op = New CalcOperation(sb, var, op)
            Loop
            ' If the input ends before a closing bracket, the group still returns what it has
            ' parsed.
            If Not String.IsNullOrEmpty(var) Then var = var.Substring(1)
            Return op
        ElseIf var(0) = ")"c Then
            ' A lone closing bracket yields no operand, so the enclosing operation evaluates to
            ' its left side only.
            var = var.Substring(1)
            Return Nothing
        Else
            Return New CalcVariable(sb, var)
        End If
    End Function
End Class
<System.Diagnostics.DebuggerDisplay("Operation = {MyOperation}")> _
Friend Class CalcOperation
    Inherits CalcBase
    Private MyOp1 As CalcBase
    Private MyOp2 As CalcBase
    Private MyOperation As Char
    Friend Sub New(ByRef sb As SearchBase, ByRef var As String, ByRef op1 As CalcBase)
        ' op1 is ByRef, so a freshly parsed left operand is also written back to the caller's
        ' variable.
        If op1 Is Nothing Then op1 = New CalcVariable(sb, var)
        MyOp1 = op1
        If String.IsNullOrEmpty(var) Then
            MyOp2 = Nothing
        Else
            MyOperation = var(0)
            var = var.Substring(1)
            MyOp2 = CalcBase.Decode(sb, var)
        End If
    End Sub
    Friend Overrides Function Calc(ByRef item As EclipseItem) As SType
        ' Without a right operand the node simply passes through its left value.
        If (MyOp1 Is Nothing) OrElse (MyOp2 Is Nothing) Then
            If MyOp1 Is Nothing Then
                Return SType.Unknown
            Else
                Return MyOp1.Calc(item)
            End If
        End If
        Select Case MyOperation
            Case "+"c : Return MyOp1.Calc(item) + MyOp2.Calc(item)
            Case "-"c : Return MyOp1.Calc(item) - MyOp2.Calc(item)
            Case "*"c : Return MyOp1.Calc(item) * MyOp2.Calc(item)
            Case "/"c : Return MyOp1.Calc(item) / MyOp2.Calc(item)
            Case Else : Return SType.Unknown
        End Select
    End Function
End Class
<System.Diagnostics.DebuggerDisplay("Group = {MyGroup} Parameter = {MyParameter}")> _
Friend Class CalcVariable
    Inherits CalcBase
    Private MyGroup As String = ""
    Private MyParameter As String = ""
    Private MySearchBase As SearchBase
    ''' <summary>
    ''' For "grp:par+1", letters fill s(0) until the colon, then s(1) until '+', leaving "+1" in var
    ''' for the caller.
    ''' </summary>
    Friend Sub New(ByRef sb As SearchBase, ByRef var As String)
        MySearchBase = sb
        Dim i As Integer
        Dim s(1) As String
        i = 0
        Do While Not String.IsNullOrEmpty(var)
            If Char.IsLetterOrDigit(var(0)) OrElse (var(0) = "_"c) OrElse (var(0) = "%") OrElse (var(0) = "$") Then
                s(i) += var(0)
                var = var.Substring(1)
            ElseIf var(0) = ":"c Then
                i += 1
                var = var.Substring(1)
            Else
                Exit Do
            End If
            ' A second colon ends the name after the colon is consumed.
            If i > 1 Then Exit Do
        Loop
        If i = 0 Then
            MyParameter = s(0)
        Else
            MyGroup = s(0)
            MyParameter = s(1)
        End If
    End Sub
    Friend Overrides Function Calc(ByRef item As EclipseItem) As SType
        Return MySearchBase.GetParameter(item, MyGroup, MyParameter, item.SearchAlsoParentENFFiles)
    End Function
End Class
