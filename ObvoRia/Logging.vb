' Builds a ListViewItem showing id, name and msg as three columns; it only returns the item for a
' caller to add.
Imports System.Windows.Forms
Public Class Logging

    Public Shared Function Log(ByVal id As String, ByVal name As String, ByVal msg As String) As ListViewItem
        Dim item As New ListViewItem
        item.Text = id
        item.SubItems.AddRange(New String() {name, msg})
        Return item

    End Function

End Class
