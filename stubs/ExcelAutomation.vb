' Stand-in for Microsoft Excel's automation objects (Microsoft.Office.Interop.Excel): Excel and COM
' are not on this machine. It holds only the members that the Office library calls.
' A workbook has one sheet, and its file is plain tab-separated text, one sheet row a line.
Imports System.IO
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Excel

    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks

        Public Sub Quit()
        End Sub
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Workbooks
        Public Function Add() As Workbook
            Return New Workbook(Nothing)
        End Function

        Public Function Open(ByVal Filename As String) As Workbook
            Dim book As New Workbook(Filename)
            Dim lines() As String = File.ReadAllLines(Filename)
            For row As Integer = 1 To lines.Length
                Dim values() As String = lines(row - 1).Split(ControlChars.Tab)
                For col As Integer = 1 To values.Length
                    If values(col - 1) <> "" Then book.ActiveSheet.Cells(Tuple.Create(row, col)) = values(col - 1)
                Next
            Next
            Return book
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly path As String
        Public ReadOnly Property ActiveSheet As New Worksheet

        Friend Sub New(ByVal path As String)
            Me.path = path
        End Sub

        ' Writes back to the file the workbook was opened from.
        Public Sub Save()
            SaveCopyAs(path)
        End Sub

        Public Sub SaveCopyAs(ByVal Filename As String)
            Dim cells As Dictionary(Of Tuple(Of Integer, Integer), String) = ActiveSheet.Cells
            Dim rows As Integer = If(cells.Count = 0, 0, cells.Keys.Max(Function(k) k.Item1))
            Dim cols As Integer = If(cells.Count = 0, 0, cells.Keys.Max(Function(k) k.Item2))
            Dim lines As New List(Of String)
            For row As Integer = 1 To rows
                Dim values As New List(Of String)
                For col As Integer = 1 To cols
                    Dim value As String = ""
                    cells.TryGetValue(Tuple.Create(row, col), value)
                    values.Add(value)
                Next
                lines.Add(String.Join(vbTab, values))
            Next
            File.WriteAllLines(Filename, lines)
        End Sub

        Public Sub Close()
        End Sub
    End Class

    Public Class Worksheet
        ' Keyed by row and column, both counted from 1; an empty cell has no entry.
        Friend ReadOnly Cells As New Dictionary(Of Tuple(Of Integer, Integer), String)

        ' Cell1 is one cell such as "B3" or a block such as "A1:Z35536".
        Public Function Range(ByVal Cell1 As String) As Range
            Dim address As Match = Regex.Match(Cell1, "^([A-Z]+)(\d+)(?::([A-Z]+)(\d+))?$", RegexOptions.IgnoreCase)
            Dim last As Integer = If(address.Groups(3).Success, 3, 1)
            Return New Range(Me, CInt(address.Groups(2).Value), ColumnNumber(address.Groups(1).Value), CInt(address.Groups(last + 1).Value), ColumnNumber(address.Groups(last).Value))
        End Function

        Private Shared Function ColumnNumber(ByVal letters As String) As Integer
            Dim number As Integer = 0
            For Each letter As Char In letters.ToUpperInvariant()
                number = number * 26 + AscW(letter) - AscW("A"c) + 1
            Next
            Return number
        End Function
    End Class

    Public Class Range
        Private ReadOnly sheet As Worksheet
        Private ReadOnly top, left, bottom, right As Integer

        Friend Sub New(ByVal sheet As Worksheet, ByVal top As Integer, ByVal left As Integer, ByVal bottom As Integer, ByVal right As Integer)
            Me.sheet = sheet
            Me.top = top
            Me.left = left
            Me.bottom = bottom
            Me.right = right
        End Sub

        Public WriteOnly Property Value As Object
            Set(ByVal value As Object)
                Value2 = value
            End Set
        End Property

        ' Sets every cell of the block. A leading apostrophe marks the value as text and is not
        ' kept.
        Public WriteOnly Property Value2 As Object
            Set(ByVal value As Object)
                Dim text As String = Convert.ToString(value)
                If text.StartsWith("'") Then text = text.Substring(1)
                For row As Integer = top To bottom
                    For col As Integer = left To right
                        If text = "" Then sheet.Cells.Remove(Tuple.Create(row, col)) Else sheet.Cells(Tuple.Create(row, col)) = text
                    Next
                Next
            End Set
        End Property
    End Class

End Namespace
