Imports System.Data
Imports System.IO
Imports SOLVETRA.COM.Office
Imports Xunit

Public Class ExcelTests

    <Fact>
    Public Sub FillDataSetSavesTheRowsUnderTheirColumnNames()
        Dim table As New DataTable
        table.Columns.Add("Name", GetType(String))
        table.Columns.Add("Amount", GetType(Integer))
        table.Columns.Add("When", GetType(Date))
        For i As Integer = 1 To 3
            table.Rows.Add("item" & i, i * 10, New Date(2026, 1, i))
        Next
        Dim book As String = Path.GetTempFileName()

        Dim sheet As New Excel
        sheet.Create()
        sheet.FillDataSet(table.DefaultView)
        sheet.Cells("B1", "Total")
        sheet.SaveAs(book)
        sheet.Close()

        Dim expected() As String = {"Name" & vbTab & "Total" & vbTab & "When",
            "item1" & vbTab & "10" & vbTab & New Date(2026, 1, 1).ToShortDateString(),
            "item2" & vbTab & "20" & vbTab & New Date(2026, 1, 2).ToShortDateString(),
            "item3" & vbTab & "30" & vbTab & New Date(2026, 1, 3).ToShortDateString()}
        Assert.Equal(expected, File.ReadAllLines(book))

        Dim reopened As New Excel
        reopened.Open(book)
        reopened.Save()
        Assert.Equal(expected, File.ReadAllLines(book))
    End Sub

End Class
