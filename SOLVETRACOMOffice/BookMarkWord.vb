' Holds one bookmark's id and text value together with a Word range and a table.
Imports Microsoft.Office.Interop.Word

Public Class BookMarkWord
    Property Table As Table
    Property Value As String
    Property Id As String
    Property Item As Range
End Class
