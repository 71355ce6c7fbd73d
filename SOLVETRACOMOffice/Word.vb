Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports System.IO
Imports Microsoft.Office.Interop.Word

Partial Public Class Word

    Private w As Document
    Private app As Microsoft.Office.Interop.Word.Application
    ''' <summary>
    ''' Start and end offsets of the range that Write and WriteLine append to.
    ''' </summary>
    Private st As Integer = 0, se As Integer = 0

    ''' <summary>
    ''' Shared, so every Word instance reports the same most recent error.
    ''' </summary>
    Private Shared _InnerException As Exception
    ''' <summary>
    ''' Ids of the WINWORD processes that Word instances started; Kill ends only these.
    ''' </summary>
    Private Shared started As New List(Of Integer)

    Public Property InnerException As Exception
        Get
            Return _InnerException
        End Get
        Set(ByVal value As Exception)
            _InnerException = value
        End Set
    End Property

    Public Sub New()
        app = StartWord()
        w = app.Documents.Add

    End Sub
    Public Sub New(ByVal file As String)

        app = StartWord()
        Try
            w = app.Documents.Open(file)
        Catch
            ' Quits the Word just started, so a failed open leaves no process behind.
            app.Quit()
            Throw
        End Try

    End Sub

    Public Sub ClearText()
        w.Range().Text = ""
        se = 0
    End Sub
    Public Sub ClearFormFields()
        w.ResetFormFields()
    End Sub

    Public Sub Write(ByVal str As String)
        ' Reads the range text and assigns it back with str appended, so the whole range is
        ' replaced; the range then ends after str, and the next write follows it.
        Dim written As Range = w.Range(st, se)
        written.Text &= str
        se = written.End
    End Sub
    Public Sub WriteLine(ByVal str As String)
        Write(str & vbCrLf)
    End Sub

    Public Function GetBookMarksName() As List(Of String)
        Dim currentList As New List(Of String)
        For Each bk As Bookmark In w.Bookmarks
            currentList.Add(bk.Name)
        Next
        Return currentList
    End Function
    Public Function Exists(ByVal id As String) As Boolean
        Return w.Bookmarks.Exists(id)
    End Function
    Public Sub MergeFiles(ByVal file() As String, ByVal output As String)
        Dim vFile As String
        Dim newFile As Document = app.Documents.Add()
        For Each vFile In file
            newFile.ActiveWindow.Selection.InsertFile(vFile)
        Next
        newFile.SaveAs(output)
        ' The sources are deleted only once the merged document is saved, and output is kept
        ' where it is one of them.
        DeleteFiles(Array.FindAll(file, Function(f) Not Path.GetFullPath(f).Equals(Path.GetFullPath(output), StringComparison.OrdinalIgnoreCase)))
        newFile.Close()

    End Sub
    Public Sub MergeFiles(ByVal bookmarkName As String, ByVal file() As String)
        Dim currentRange As Range = GetBookMark(bookmarkName), vFile As String
        ' If no bookmark range is found, the files go at the end of the document.
        If currentRange Is Nothing Then
            currentRange = w.Range(w.Range().End, w.Range().End)
        End If
        For Each vFile In file
            currentRange.InsertFile(vFile)
        Next
    End Sub

    Public Sub DeleteFiles(ByVal files() As String)
        Dim vFile As String
        For Each vFile In files
            If System.IO.File.Exists(vFile) Then
                System.IO.File.Delete(vFile)
            End If
        Next
    End Sub

    Public Sub SaveAs(ByVal filename As String)
        Try
            ' Any existing file at filename is removed before saving, except the document's own
            ' file, which Word holds open.
            If System.IO.File.Exists(filename) AndAlso Not System.IO.Path.GetFullPath(filename).Equals(w.FullName, StringComparison.OrdinalIgnoreCase) Then : System.IO.File.Delete(filename) : End If
            w.SaveAs(filename)
            ' Pumps Windows messages until Word reports the document saved.
            While Not w.Saved
                System.Windows.Forms.Application.DoEvents()
            End While
            ' Errors are stored rather than thrown. A successful save clears them, so callers
            ' check Exception().
            _InnerException = Nothing
        Catch ex As Exception
            _InnerException = ex
        End Try
    End Sub

    Public Sub Close()
        Try
            w.Close()
            app.Quit()
            w = Nothing
            GC.Collect()
        Catch ex As Exception
            _InnerException = ex
        Finally
            ' Runs even after a failure and ends the WINWORD processes that Word instances started.
            Kill()
        End Try
       
    End Sub

    Public Shared Sub Kill()
        For Each p As Process In Process.GetProcessesByName("WINWORD")
            If started.Contains(p.Id) Then p.Kill()
        Next
    End Sub
    ''' <summary>
    ''' Starts Word and notes the WINWORD processes that appeared with it.
    ''' </summary>
    Private Shared Function StartWord() As Microsoft.Office.Interop.Word.Application
        Dim running As List(Of Integer) = WordIds()
        StartWord = New ApplicationClass()
        started.AddRange(WordIds().FindAll(Function(id) Not running.Contains(id)))
    End Function
    Private Shared Function WordIds() As List(Of Integer)
        Return Process.GetProcessesByName("WINWORD").Select(Function(p) p.Id).ToList()
    End Function
    Public Shared Function Exception() As Exception
        Return _InnerException
    End Function
End Class
