Imports System.Data
Imports System.IO
Imports SOLVETRA.COM.Office
Imports Xunit

Public Class ExcelTests

    <Fact>
    Public Sub FillDataSetSavesTheRowsUnderTheirColumnNames()
        ' Three column types check how text, integers and dates reach the tab-separated sheet
        ' file.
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
        ' Filling the sheet must leave the source table's first row where it was.
        Assert.Equal("item1", table.Rows(0)("Name"))
        ' Overwrites the second header cell, so the expected first line reads Total instead of
        ' Amount.
        sheet.Cells("B1", "Total")
        sheet.SaveAs(book)
        sheet.Close()

        ' Integers are expected as plain numbers and dates as their short date text in the current
        ' culture.
        Dim expected() As String = {"Name" & vbTab & "Total" & vbTab & "When",
            "item1" & vbTab & "10" & vbTab & New Date(2026, 1, 1).ToShortDateString(),
            "item2" & vbTab & "20" & vbTab & New Date(2026, 1, 2).ToShortDateString(),
            "item3" & vbTab & "30" & vbTab & New Date(2026, 1, 3).ToShortDateString()}
        Assert.Equal(expected, File.ReadAllLines(book))

        Dim reopened As New Excel
        ' Opening the file and saving it with no changes must write back the same lines.
        reopened.Open(book)
        reopened.Save()
        Assert.Equal(expected, File.ReadAllLines(book))
    End Sub

    <Fact>
    Public Sub FillDataSetWritesPastColumnZAndLeavesAnEmptyDateEmpty()
        Dim table As New DataTable
        ' 26 integer columns plus When put When in column 27, the first one past Z, which is index
        ' 26 once the header line is split.
        For i As Integer = 1 To 26
            table.Columns.Add("C" & i, GetType(Integer))
        Next
        table.Columns.Add("When", GetType(Date))
        table.Rows.Add(Enumerable.Range(1, 26).Cast(Of Object).Concat({DBNull.Value}).ToArray())
        Dim book As String = Path.GetTempFileName()

        Dim sheet As New Excel
        sheet.Create()
        sheet.FillDataSet(table.DefaultView)
        sheet.SaveAs(book)

        Dim lines() As String = File.ReadAllLines(book)
        Assert.Equal("When", lines(0).Split(ControlChars.Tab)(26))
        ' The empty date leaves cell 27 empty, so the data row ends in a tab, because every row is
        ' written as wide as the rightmost filled cell in any row.
        Assert.Equal(String.Join(vbTab, Enumerable.Range(1, 26)) & vbTab, lines(1))
    End Sub

    <Fact>
    Public Sub CloseLeavesAnotherRunningSpreadsheetAlone()
        ' Runs a sleeping process whose name starts with EXCEL. Closing the sheet must not end it,
        ' so waiting half a second for it to exit must time out.
        Dim other As String = Path.Combine(Path.GetTempPath(), "EXCEL" & Path.GetRandomFileName())
        File.Copy("/bin/sleep", other)
        Dim running As Process = Process.Start(other, "30")
        Try
            Dim sheet As New Excel
            sheet.Create()
            sheet.Close()
            Assert.False(running.WaitForExit(500))
        Finally
            If Not running.HasExited Then running.Kill()
            File.Delete(other)
        End Try
    End Sub

End Class
