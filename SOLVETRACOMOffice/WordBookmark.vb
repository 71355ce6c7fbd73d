Imports Microsoft.Office.Interop.Word

Partial Public Class Word

    ''' <summary>
    ''' Puts text in the bookmark's place; as in Word, the bookmark is gone afterwards.
    ''' </summary>
    Public Sub WriteByBookmark(ByVal name As String, ByVal text As String)
        w.Bookmarks.Item(name).Range.Text = text
    End Sub

    ''' <summary>
    ''' The bookmark's range, or Nothing where the document has no bookmark of that name.
    ''' </summary>
    Public Function GetBookMark(ByVal name As String) As Range
        If Not w.Bookmarks.Exists(name) Then Return Nothing
        Return w.Bookmarks.Item(name).Range
    End Function

End Class
