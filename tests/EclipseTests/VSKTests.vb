Imports System.Globalization
Imports System.Threading
Imports VSKLibrary

Public Class VSKTests
    ' Reaches the parameter-string parser, which VSKElement keeps for its subclasses.
    Private Class Probe
        Inherits VSKElement
        Private Sub New(ByRef xe As XElement)
            MyBase.New(xe)
        End Sub
        ''' <summary>
        ''' Exposes the inherited parser to the test, since only a subclass can reach it.
        ''' </summary>
        Shared Function Resolve(s As String, list As List(Of VSKParameter)) As Double()
            Return ResolveParameterString(s, list)
        End Function
    End Class

    <Fact>
    Public Sub ExpressionOperandReadsAPointWhateverTheLocale()
        Dim list As New List(Of VSKParameter) From {New VSKParameter(<Parameter NAME="L" VALUE="2"/>)}
        Dim saved As CultureInfo = Thread.CurrentThread.CurrentCulture
        ' German culture uses a comma as the decimal separator, so a culture-sensitive parse would
        ' misread "2.5".
        Thread.CurrentThread.CurrentCulture = New CultureInfo("de-DE")
        Try
            ' With L = 2, the space separates two expressions: 2*2.5 gives 5 and -2/2 gives -1.
            Assert.Equal({5.0, -1.0}, Probe.Resolve("L*2.5 -L/2", list))
        Finally
            ' Restoring in Finally keeps later tests on this thread on the original culture.
            Thread.CurrentThread.CurrentCulture = saved
        End Try
    End Sub
End Class
