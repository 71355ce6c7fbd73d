' Shared helpers for stripping HTML to text, turning BR tags into line breaks, looking up IntroID
' keys, and holding a debug ListView.
Imports System.Text.RegularExpressions
Imports System.Windows.Forms


Public Class Util

    Private Shared _debug As ListView

    Public Shared WriteOnly Property Debug() As ListView
        Set(ByVal value As ListView)
            _debug = value
        End Set
    End Property

    Public Shared Function CheckSchema() As Boolean
        Return True
    End Function

    Public Shared Function Html2Text(ByVal html As String) As String
        ' Matches opening, closing and self-closing tags with optional quoted or bare attributes.
        ' CRLFs are removed and entities decoded before tags are stripped, so "&lt;b&gt;x" becomes
        ' "<b>x" and then "x".
        Dim reg As String = "</?\w+((\s+\w+(\s*=\s*(?:"".*?""|'.*?'|[^'"">\s]+))?)+\s*|\s*)/?>"
        Dim reHtml As New Regex(reg)
        Return reHtml.Replace(System.Web.HttpUtility.HtmlDecode(html.Replace(vbCrLf, "")), "")
    End Function

    Public Shared Function BR2NL(ByVal html As String) As String
        ' Matches only "<BR>" and "<BR />" in any case; "<br/>" with no space is left unchanged.
        Dim reBr As New Regex("<BR />|<BR>", RegexOptions.IgnoreCase)
        Return reBr.Replace(html, NewLine)
    End Function

#Region "Base Util"
    Public Shared ReadOnly Property NewLine() As String
        Get
            Return vbCrLf
        End Get
    End Property
#End Region

#Region "ListItem"
    Public Shared Shadows Function Items(ByVal key As String) As String
        ' A key outside IntroID1 to IntroID8 throws KeyNotFoundException.
        Items = ListItem()(key)
    End Function

    Public Shared Function ListItem() As Dictionary(Of String, String)

        ' A new dictionary is built on every call, mapping IntroID1 through IntroID8 each to
        ' "Detail".
        Dim Lists As New Dictionary(Of String, String)
        Dim i As Integer

        For i = 1 To 8
            Lists.Add("IntroID" & i, "Detail")
        Next
        Return Lists
    End Function


#End Region


End Class
