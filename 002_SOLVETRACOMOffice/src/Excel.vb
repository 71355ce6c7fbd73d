Imports System.Runtime.InteropServices
Public Class Excel

    ''' <summary>
    ''' c is the character code of the current column letter: 65 gives "A" through Chr, so only
    ''' single-letter columns can be addressed.
    ''' </summary>
    Private c As Integer = 65
    ''' <summary>
    ''' r is the 1-based current row and is never reset, so a later FillDataSet call writes below
    ''' the earlier one.
    ''' </summary>
    Private r As Integer = 1

    Private xlsExcel As Microsoft.Office.Interop.Excel.Application
    Private wkbExcel As Microsoft.Office.Interop.Excel.Workbook
    Private wksExcel As Microsoft.Office.Interop.Excel.Worksheet

    Public Sub Create()
        xlsExcel = New Microsoft.Office.Interop.Excel.ApplicationClass()
        wkbExcel = xlsExcel.Workbooks.Add()
        wksExcel = wkbExcel.ActiveSheet
    End Sub
    Public Sub Open(ByVal filename As String)
        xlsExcel = New Microsoft.Office.Interop.Excel.ApplicationClass()
        wkbExcel = xlsExcel.Workbooks.Open(filename)

        wksExcel = wkbExcel.ActiveSheet
    End Sub

    Public Sub Cells(ByVal cell As String, ByVal dta As String)
        wksExcel.Range(cell).Value = dta
    End Sub
    Public Sub [FillDataSet](ByVal dv As System.Data.DataView)

        With wksExcel
            ' Blanks the fixed block A1:Z35536 before writing.
            .Range("A1:Z35536").Value = ""

            For Each dataCol As Data.DataColumn In dv.Table.Columns

                .Range(GetCurrentRange()).Value = dataCol.ColumnName
                c += 1

            Next
            ' Back to column A on the row after the headers.
            c = 65
            r += 1

            For Each dataRowView As Data.DataRowView In dv
                For Each dataCol As Data.DataColumn In dv.Table.Columns
                    Select Case Type.GetTypeCode(dataCol.DataType)
                        ' Except for DESC and U, string values get a leading apostrophe so they
                        ' are stored as text. The prefix is written back into the caller's
                        ' DataView rows.
                        Case TypeCode.String : If dataCol.ColumnName <> "DESC" AndAlso dataCol.ColumnName <> "U" Then dataRowView(dataCol.ColumnName) = "'" & dataRowView(dataCol.ColumnName)
                    End Select
                    If Type.GetTypeCode(dataCol.DataType) = TypeCode.DateTime Then
                        ' Dates go in as apostrophe-prefixed short-date text, so they are not
                        ' stored as date values.
                        .Range(GetCurrentRange()).Value2 = "'" & CType(dataRowView(dataCol.ColumnName), Date).ToShortDateString
                    Else
                        .Range(GetCurrentRange).Value2 = dataRowView(dataCol.ColumnName)
                    End If

                    c += 1
                Next
                c = 65 : r += 1
            Next

        End With

    End Sub
    Public Sub Save()
        wkbExcel.Save()
    End Sub
    Public Sub SaveAs(ByVal filename As String)
        ' Writes a copy to filename. The open workbook keeps its own path.
        wkbExcel.SaveCopyAs(filename)
    End Sub

    Public Sub Close()
        wkbExcel.Close()
        xlsExcel.Quit()

        ' Ends every process whose name contains "EXCEL", not only the one this class started.
        Dim vProcesses() As Process
        vProcesses = Process.GetProcesses(".")
        For Each p As Process In vProcesses
            If p.ProcessName.Contains("EXCEL") Then
                p.Kill()
            End If
        Next
    End Sub
    Private Function GetCurrentRange() As String
        ' For example, c = 66 and r = 3 give "B3".
        GetCurrentRange = CStr(String.Format("{0}{1}", Chr(c), r))
    End Function
End Class
