' Stand-in for Microsoft Word's automation objects (Microsoft.Office.Interop.Word): Word and COM
' are not on this machine. It holds only the members that the Office library calls.
' A document is an RTF file, which Word also opens under a .doc name, and a bookmark is
' {\*\bkmkstart NAME}...{\*\bkmkend NAME}. Range positions count the characters of the RTF body,
' and a range keeps its positions when the document changes elsewhere.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Word

    Public Class Application
        Public ReadOnly Property Documents As New Documents

        Public Sub Quit()
        End Sub
    End Class

    Public Class ApplicationClass
        Inherits Application
    End Class

    Public Class Documents
        Public Function Add() As Document
            Return New Document("{\rtf1\ansi\deff0{\fonttbl{\f0 Tahoma;}}", "")
        End Function

        Public Function Open(ByVal FileName As String) As Document
            Return Document.Read(FileName)
        End Function
    End Class

    Public Class Document
        ' RTF keeps 8-bit text; Latin-1 reads and writes those bytes unchanged.
        Friend Shared ReadOnly Latin1 As Encoding = Encoding.GetEncoding(28591)
        ' "{\rtf1", its control words and the header groups (font table and the like); text, a
        ' paragraph mark or a bookmark starts the body.
        Private Shared ReadOnly Header As New Regex("^\{\\rtf1(?:\s+|\\(?!(?:par|tab|line|u-?\d+)\b)[a-z]+-?\d* ?|\{\\(?:fonttbl|colortbl|stylesheet|info|\*\\(?!bkmk))(?:[^{}]|\{(?<d>)|\}(?<-d>))*(?(d)(?!))\})*")

        Private ReadOnly prolog As String
        Friend Body As String

        Public Property Saved As Boolean = True
        ' The file the document was opened from or last saved to; Nothing for a new document.
        Public Property FullName As String
        Public ReadOnly Property ActiveWindow As Window

        Friend Sub New(ByVal prolog As String, ByVal body As String)
            Me.prolog = prolog
            Me.Body = body
            ActiveWindow = New Window(New Range(Me, 0, 0))
        End Sub

        Friend Shared Function Read(ByVal fileName As String) As Document
            Dim rtf As String = File.ReadAllText(fileName, Latin1)
            Dim bodyStart As Integer = Header.Match(rtf).Length
            Return New Document(rtf.Substring(0, bodyStart), rtf.Substring(bodyStart, rtf.LastIndexOf("}"c) - bodyStart)) With {.FullName = Path.GetFullPath(fileName)}
        End Function

        Public Function Range() As Range
            Return New Range(Me, 0, Body.Length)
        End Function

        Public Function Range(ByVal Start As Integer, ByVal [End] As Integer) As Range
            Return New Range(Me, Start, [End])
        End Function

        Public ReadOnly Property Bookmarks As Bookmarks
            Get
                Return New Bookmarks(Me)
            End Get
        End Property

        ' The documents here hold no form fields, so there is nothing to reset.
        Public Sub ResetFormFields()
        End Sub

        Public Sub SaveAs(ByVal FileName As String)
            File.WriteAllText(FileName, prolog & Body & "}", Latin1)
            Me.FullName = Path.GetFullPath(FileName)
            Saved = True
        End Sub

        Public Sub Close()
        End Sub
    End Class

    Public Class Window
        Public ReadOnly Property Selection As Range

        Friend Sub New(ByVal selection As Range)
            Me.Selection = selection
        End Sub
    End Class

    Public Class Bookmarks
        Implements IEnumerable

        Private ReadOnly doc As Document

        Friend Sub New(ByVal doc As Document)
            Me.doc = doc
        End Sub

        Private Function Found() As List(Of Bookmark)
            Dim list As New List(Of Bookmark)
            For Each m As Match In Regex.Matches(doc.Body, "\{\\\*\\bkmkstart ([^}]*)\}")
                list.Add(New Bookmark(doc, m.Groups(1).Value.Trim(), m.Index))
            Next
            Return list
        End Function

        Public Function Exists(ByVal Name As String) As Boolean
            Return Found().Exists(Function(b) b.Name = Name)
        End Function

        Public Function Item(ByVal Name As String) As Bookmark
            Dim mark As Bookmark = Found().Find(Function(b) b.Name = Name)
            If mark Is Nothing Then Throw New ArgumentException("The requested member of the collection does not exist: " & Name)
            Return mark
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Found().GetEnumerator()
        End Function
    End Class

    Public Class Bookmark
        Private ReadOnly doc As Document
        Private ReadOnly start As Integer
        Public ReadOnly Property Name As String

        Friend Sub New(ByVal doc As Document, ByVal name As String, ByVal start As Integer)
            Me.doc = doc
            Me.Name = name
            Me.start = start
        End Sub

        ' From the start mark to the end mark, both included, so new text replaces the bookmark.
        Public ReadOnly Property Range As Range
            Get
                Dim endMark As Match = New Regex("\{\\\*\\bkmkend " & Regex.Escape(Name) & "\}").Match(doc.Body, start)
                Return New Range(doc, start, If(endMark.Success, endMark.Index + endMark.Length, doc.Body.IndexOf("}"c, start) + 1))
            End Get
        End Property
    End Class

    Public Class Range
        Private ReadOnly doc As Document
        Private start, finish As Integer

        Friend Sub New(ByVal doc As Document, ByVal start As Integer, ByVal finish As Integer)
            Me.doc = doc
            Me.start = start
            Me.finish = finish
        End Sub

        Public ReadOnly Property [End] As Integer
            Get
                Return finish
            End Get
        End Property

        Public Property Text As String
            Get
                Return Regex.Replace(doc.Body.Substring(start, finish - start), "\{\\\*[^{}]*\}|\\u(-?\d+) ?(?:\\'[0-9a-f]{2}|[^\\{}])?|\\([a-z]+)-?\d* ?|\\'([0-9a-f]{2})|\\(.)|[{}\r\n]", AddressOf Decode)
            End Get
            Set(ByVal value As String)
                Replace(Escape(value))
            End Set
        End Property

        ' Puts in the body of another RTF file; the range then stands after it, so the next file
        ' follows.
        Public Sub InsertFile(ByVal FileName As String)
            Replace(Document.Read(FileName).Body)
            start = finish
        End Sub

        Private Sub Replace(ByVal rtf As String)
            doc.Body = doc.Body.Remove(start, finish - start).Insert(start, rtf)
            finish = start + rtf.Length
            doc.Saved = False
        End Sub

        Private Shared Function Escape(ByVal text As String) As String
            Dim rtf As New StringBuilder
            For Each c As Char In text.Replace(vbCrLf, vbCr).Replace(vbLf, vbCr)
                Select Case c
                    Case "\"c, "{"c, "}"c : rtf.Append("\"c).Append(c)
                    Case ControlChars.Cr : rtf.Append("\par ")
                    Case ControlChars.Tab : rtf.Append("\tab ")
                    Case Else
                        If AscW(c) < 128 Then rtf.Append(c) Else rtf.Append("\u").Append(CShort(AscW(c) - If(AscW(c) > 32767, 65536, 0))).Append("?"c)
                End Select
            Next
            Return rtf.ToString()
        End Function

        ' One RTF token to its text; a \u character's fallback character is dropped with it.
        Private Shared Function Decode(ByVal token As Match) As String
            If token.Groups(3).Success Then Return ChrW(Convert.ToInt32(token.Groups(3).Value, 16))
            If token.Groups(4).Success Then Return If("\{}".Contains(token.Groups(4).Value), token.Groups(4).Value, "")
            If token.Groups(1).Success Then Return ChrW(CInt(token.Groups(1).Value) And &HFFFF)
            Select Case token.Groups(2).Value
                Case "par", "line" : Return vbCr
                Case "tab" : Return vbTab
            End Select
            Return ""
        End Function
    End Class

End Namespace
