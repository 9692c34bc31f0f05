Imports System.Reflection

Module ControlEvents
    ' Raises a protected On<event> of a control, as Windows does for a mouse or key press.
    Sub Raise(target As Object, onEvent As String, e As EventArgs)
        target.GetType().GetMethod(onEvent, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(target, {e})
    End Sub
End Module
