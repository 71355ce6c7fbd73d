Imports System.Runtime.InteropServices
Public Class Excel

    ''' <summary>
    ''' c is the current column as a character code: 65 gives "A" through Chr, 90 "Z", and past 90
    ''' the column takes two letters, so 91 gives "AA".
    ''' </summary>
    Private c As Integer = 65
    ''' <summary>
    ''' r is the 1-based current row; each FillDataSet call starts again at row 1.
    ''' </summary>
    Private r As Integer = 1

    Private xlsExcel As Microsoft.Office.Interop.Excel.Application
    Private wkbExcel As Microsoft.Office.Interop.Excel.Workbook
    Private wksExcel As Microsoft.Office.Interop.Excel.Worksheet
    ''' <summary>
    ''' Ids of the EXCEL processes that this instance started; Close ends only these.
    ''' </summary>
    Private started As New List(Of Integer)

    Public Sub Create()
        StartExcel()
        wkbExcel = xlsExcel.Workbooks.Add()
        wksExcel = wkbExcel.ActiveSheet
    End Sub
    Public Sub Open(ByVal filename As String)
        StartExcel()
        wkbExcel = xlsExcel.Workbooks.Open(filename)

        wksExcel = wkbExcel.ActiveSheet
    End Sub

    Public Sub Cells(ByVal cell As String, ByVal dta As String)
        wksExcel.Range(cell).Value = dta
    End Sub
    Public Sub FillDataSet(ByVal dv As System.Data.DataView)

        With wksExcel
            ' Blanks the fixed block A1:Z35536, then writes from its first row.
            .Range("A1:Z35536").Value = ""
            r = 1

            For Each dataCol As Data.DataColumn In dv.Table.Columns

                .Range(GetCurrentRange()).Value = dataCol.ColumnName
                c += 1

            Next
            ' Back to column A on the row after the headers.
            c = 65
            r += 1

            For Each dataRowView As Data.DataRowView In dv
                For Each dataCol As Data.DataColumn In dv.Table.Columns
                    Dim value As Object = dataRowView(dataCol.ColumnName)
                    Select Case Type.GetTypeCode(dataCol.DataType)
                        ' Except for DESC and U, string values get a leading apostrophe so they
                        ' are stored as text. The caller's rows keep their values.
                        Case TypeCode.String : If dataCol.ColumnName <> "DESC" AndAlso dataCol.ColumnName <> "U" Then value = "'" & value
                    End Select
                    If Type.GetTypeCode(dataCol.DataType) = TypeCode.DateTime AndAlso Not IsDBNull(value) Then
                        ' Dates go in as apostrophe-prefixed short-date text, so they are not
                        ' stored as date values. An empty date leaves its cell empty.
                        .Range(GetCurrentRange()).Value2 = "'" & CType(value, Date).ToShortDateString
                    Else
                        .Range(GetCurrentRange).Value2 = value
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

        ' Ends the EXCEL processes that this instance started, and no other.
        For Each p As Process In Process.GetProcesses(".")
            If started.Contains(p.Id) AndAlso p.ProcessName.Contains("EXCEL") Then
                p.Kill()
            End If
        Next
    End Sub
    Private Function GetCurrentRange() As String
        ' For example, c = 66 and r = 3 give "B3", and c = 92 and r = 3 give "AB3".
        GetCurrentRange = String.Format("{0}{1}{2}", If(c > 90, Chr(64 + (c - 65) \ 26), ""), Chr(65 + (c - 65) Mod 26), r)
    End Function
    ''' <summary>
    ''' Starts Excel and notes the EXCEL processes that appeared with it.
    ''' </summary>
    Private Sub StartExcel()
        Dim running As List(Of Integer) = ExcelIds()
        xlsExcel = New Microsoft.Office.Interop.Excel.ApplicationClass()
        started = ExcelIds().FindAll(Function(id) Not running.Contains(id))
    End Sub
    Private Shared Function ExcelIds() As List(Of Integer)
        Return Process.GetProcessesByName("EXCEL").Select(Function(p) p.Id).ToList()
    End Function
End Class
