' Copies a two-dimensional object array into a new Excel workbook that is shown to the user, or
' into a CSV or tab-separated text file picked through a save dialog. Both routines treat the
' first dimension as rows and the second as columns. Each reports any failure in an error message
' box instead of throwing it to the caller.
Imports Excel = Microsoft.Office.Interop.Excel

Module ExportExcel

    Public Sub ExportArrayToExcel(ByRef arr As Object(,))
        Try
            'Start Excel and get Application object.
            Dim XLApp As New Excel.Application
            'Add a new workbook
            Dim theBook As Excel.Workbook = XLApp.Workbooks.Add
            ' Index 1 is deleted again and again until one sheet is left, so the sheet taken below
            ' is the workbook's only sheet.
            While theBook.Worksheets.Count > 1 'Delete all but one worksheet
                theBook.Worksheets(1).Delete()
            End While
            Dim theSheet As Excel.Worksheet = theBook.Worksheets(1)
            ' The range runs from A1 to cell (rows, columns), so a single assignment writes the
            ' whole array; a 3 by 4 array fills A1:D3.
            theSheet.Range(XLApp.Cells(1, 1).address, _
                           XLApp.Cells(arr.GetLength(0), arr.GetLength(1)).address).Value = _
                           arr
            ' Handing the instance to the user and showing it keeps Excel open after this method
            ' returns.
            XLApp.UserControl = True
            XLApp.Visible = True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR: EXPORT TO EXCEL", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Public Sub ExportArrayToASCII(ByRef arr As Object(,))
        Dim writer As System.IO.StreamWriter = Nothing
        Try
            Dim saveFileDialog As New SaveFileDialog
            saveFileDialog.AddExtension = True
            saveFileDialog.Filter = "Comma separated values files (*.csv)|*.csv|Tab separated ASCII files (*.txt)|*.txt"
            If saveFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                Dim bCSV As Boolean = False
                ' The check ignores case, so a name ending in .CSV is written comma separated too.
                If IO.Path.GetExtension(saveFileDialog.FileName).ToLower = ".csv" Then bCSV = True
                ' CreateText replaces any existing file at the chosen path.
                writer = IO.File.CreateText(saveFileDialog.FileName)
                For i As Integer = 0 To arr.GetLength(0) - 1
                    Dim line As String = ""
                    For j As Integer = 0 To arr.GetLength(1) - 1
                        If j > 0 Then _
                            line &= If(bCSV, ",", vbTab)
                        Dim val As Double
                        ' In CSV output, numbers are written with the invariant culture, so the
                        ' decimal point is always a dot and cannot be mistaken for the field
                        ' comma. Tab output passes Nothing, which uses the current culture.
                        If Double.TryParse(arr(i, j).ToString(), val) Then
                            line &= val.ToString(If(bCSV, System.Globalization.NumberFormatInfo.InvariantInfo, Nothing))
                        Else
                            line &= arr(i, j).ToString
                        End If
                    Next
                    writer.WriteLine(line)
                Next
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "ERROR: EXPORT TO ASCII", _
                            MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The writer is closed on both success and error, so rows already written before a
            ' failure are flushed to the file.
            If writer IsNot Nothing Then
                writer.Close()
            End If
        End Try
    End Sub

End Module
