' Loads an XML file and walks the root's top-level nodes in document order, choosing a target by
' node name. Each FULLPAPER becomes an ObjectMapping in the returned list. FULLPAPER2, CATINFO and
' CAT1 to CAT9 fill shared holder objects exposed through shared properties. Any other node
' becomes a DataSet named after it, appended to IntroDataSet. All state is Shared: a load
' overwrites the sections it finds but leaves holders for absent sections with their earlier
' datasets, and the returned list is the same instance that the next call clears.
Imports System.Data
Imports System.Xml
Imports System.IO

Imports System.Windows.Forms

Public Class DBUtil

    ''' <summary>
    ''' The loader writes into whatever object _FullPaper2 currently holds. After this setter runs,
    ''' the next load therefore fills the caller-supplied Contents.
    ''' </summary>
    Public Shared Property FullPaper2() As Contents
        Get
            Return _FullPaper2
        End Get
        Set(ByVal value As Contents)
            _FullPaper2 = value
        End Set
    End Property
    Public Shared Property Catinfo() As Catinfocontent
        Get
            Return _CATINFO
        End Get
        Set(ByVal value As Catinfocontent)
            _CATINFO = value
        End Set
    End Property
    Public Shared Property Cat1() As Cat1content
        Get
            Return _CAT1
        End Get
        Set(ByVal value As Cat1content)
            _CAT1 = value
        End Set
    End Property

    Public Shared Property Cat2content() As Cat2content
        Get
            Return _CAT2
        End Get
        Set(ByVal value As Cat2content)
            _CAT2 = value
        End Set
    End Property

    Public Shared Property Cat3content() As Cat3content
        Get
            Return _CAT3
        End Get
        Set(ByVal value As Cat3content)
            _CAT3 = value
        End Set
    End Property

    Public Shared Property Cat4content() As Cat4content
        Get
            Return _CAT4
        End Get
        Set(ByVal value As Cat4content)
            _CAT4 = value
        End Set
    End Property

    Public Shared Property Cat5content() As Cat5content
        Get
            Return _CAT5
        End Get
        Set(ByVal value As Cat5content)
            _CAT5 = value
        End Set
    End Property

    Public Shared Property Cat6content() As Cat6content
        Get
            Return _CAT6
        End Get
        Set(ByVal value As Cat6content)
            _CAT6 = value
        End Set
    End Property

    Public Shared Property Cat7content() As Cat7content
        Get
            Return _CAT7
        End Get
        Set(ByVal value As Cat7content)
            _CAT7 = value
        End Set
    End Property

    Public Shared Property Cat8content() As Cat8content
        Get
            Return _CAT8
        End Get
        Set(ByVal value As Cat8content)
            _CAT8 = value
        End Set
    End Property

    Public Shared Property Cat9content() As Cat9content
        Get
            Return _CAT9
        End Get
        Set(ByVal value As Cat9content)
            _CAT9 = value
        End Set
    End Property

    ''' <summary>
    ''' Holds a dataset for every top-level element of the last loaded file that is not otherwise
    ''' recognised.
    ''' </summary>
    Public Shared Property IntroDataSet() As List(Of DataSet)
        Get
            Return _IntroDataSet
        End Get
        Set(ByVal value As List(Of DataSet))
            _IntroDataSet = value
        End Set
    End Property

    ''' <summary>
    ''' Returned directly by GetDataSetFromXML and cleared at the start of every call, so a list
    ''' kept by a caller empties and refills on the next load.
    ''' </summary>
    Private Shared listDataSet As New List(Of ObjectMapping)
    Private Shared _IntroDataSet As New List(Of DataSet)
    Private Shared _FullPaper2 As New Contents
    Private Shared _CATINFO As New Catinfocontent
    Private Shared _CAT1 As New Cat1content
    Private Shared _CAT2 As New Cat2content
    Private Shared _CAT3 As New Cat3content
    Private Shared _CAT4 As New Cat4content
    Private Shared _CAT5 As New Cat5content
    Private Shared _CAT6 As New Cat6content
    Private Shared _CAT7 As New Cat7content
    Private Shared _CAT8 As New Cat8content
    Private Shared _CAT9 As New Cat9content

    'Cat1tecname,Cat1atleastid,Cat1digitmin,Cat1digitmax,Cat1inrep,Cat1digitlay,Cat1layout,Cat1lenn,Form,Cat1Text1,Cat1Text2,Cat1Text3,Cat1Text4,Cat1Text5,Cat1Text6,Cat1Text7,Cat1Text8,Cat1Text9,Cat1Text10,Cat1Text11,Cat1Text12,Cat1Text13,Cat1Text14,Cat1Text15


    Public Shared Function GetDataSetFromXML(ByVal xmlFilename As String, Optional ByVal dsName As String = "DataSet1") As List(Of ObjectMapping)
        ' Any failure, including a parse error or too few child elements, is rethrown below as one
        ' generic exception with the original as InnerException.
        Try

            ' Cleared so that only this file's FULLPAPER entries are returned, and only its intro kept.
            listDataSet.Clear() 'Mapping to data
            _IntroDataSet.Clear()

            ' Load the XML file into the XmlDocument
            Dim xmlDoc As New XmlDocument
            ' With no resolver, Load does not fetch external DTDs or entities that the document
            ' references.
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(xmlFilename)

            'check SolraRo schema.
            If xmlDoc.DocumentElement.ChildNodes.Count = 0 Then
                ' A root with no child nodes at all is rejected. The message reaches the caller
                ' only as the InnerException of the wrapper thrown in the Catch.
                Throw New Exception("SolraRo Schema must has value")
            End If

            ' FirstChild/NextSibling visits every node type, so a comment under the root has a
            ' name such as "#comment" and falls to the Else branch.
            Dim node As XmlNode = xmlDoc.DocumentElement.FirstChild

            Do While node IsNot Nothing

                ' Expects at least four children in order: objective, index, text index and
                ' no-index. With fewer, child becomes Nothing and child.OuterXml throws, which the
                ' Catch wraps.
                If node.Name = "FULLPAPER" Then
                    Dim child As XmlNode = node.FirstChild
                    Dim dsObjective As DataSet = New DataSet
                    Dim srContent As New StringReader(child.OuterXml)
                    dsObjective.ReadXml(srContent)

                    child = child.NextSibling
                    srContent = New StringReader(child.OuterXml)

                    ' Only the first table read from this child is kept. Copy is needed because a
                    ' DataTable already owned by dsIndex1 cannot be added to another DataSet.
                    Dim dsIndex1 As DataSet = New DataSet(child.Name)
                    dsIndex1.ReadXml(srContent)

                    Dim dsIndex As DataSet = New DataSet
                    If dsIndex1.Tables.Count > 0 Then
                        dsIndex.Tables.Add(dsIndex1.Tables(0).Copy)
                    Else
                        ' An empty placeholder keeps the table positions fixed. For example, if
                        ' only the text-index child is empty, dsIndex still has a real table at 0
                        ' and 2 and an empty one at 1.
                        dsIndex.Tables.Add()

                    End If

                    child = child.NextSibling
                    srContent = New StringReader(child.OuterXml)
                    Dim dsTextIndex As DataSet = New DataSet(child.Name)
                    dsTextIndex.ReadXml(srContent)

                    If dsTextIndex.Tables.Count > 0 Then
                        dsIndex.Tables.Add(dsTextIndex.Tables(0).Copy)
                    Else
                        dsIndex.Tables.Add()
                    End If

                    child = child.NextSibling
                    srContent = New StringReader(child.OuterXml)
                    Dim dsNoIndex As DataSet = New DataSet(child.Name)
                    dsNoIndex.ReadXml(srContent)
                    If dsNoIndex.Tables.Count > 0 Then
                        dsIndex.Tables.Add(dsNoIndex.Tables(0).Copy)
                    Else
                        dsIndex.Tables.Add()

                    End If

                    ' One mapping is added per FULLPAPER element, in document order.
                    Dim objectMapping As ObjectMapping = New ObjectMapping
                    objectMapping.Objective = dsObjective
                    objectMapping.Index = dsIndex
                    listDataSet.Add(objectMapping)
                ElseIf node.Name = "FULLPAPER2" Then
                    Dim xmlDocFULL As XmlDocument = New XmlDocument
                    ' Reparsed into its own document. Here FirstChild is the FULLPAPER2 element
                    ' itself, and ChildNodes(0..2) pick its first three children by position.
                    xmlDocFULL.LoadXml(node.OuterXml)

                    Dim child As XmlNode = xmlDocFULL.FirstChild.ChildNodes(0)
                    Dim srContent As StringReader = New StringReader(child.OuterXml)
                    _FullPaper2.Content = New DataSet
                    _FullPaper2.Content.ReadXml(srContent)

                    child = xmlDocFULL.FirstChild.ChildNodes(1)
                    srContent = New StringReader(child.OuterXml)
                    _FullPaper2.Summary = New DataSet
                    _FullPaper2.Summary.ReadXml(srContent)

                    child = xmlDocFULL.FirstChild.ChildNodes(2)
                    srContent = New StringReader(child.OuterXml)
                    _FullPaper2.AppendixA = New DataSet
                    _FullPaper2.AppendixA.ReadXml(srContent)

                    ' Neither appendix is read from the file. Each gets one empty table so that
                    ' code indexing Tables(0) still finds a table.
                    _FullPaper2.AppendixB = New DataSet
                    _FullPaper2.AppendixB.Tables.Add()

                    _FullPaper2.AppendixC = New DataSet
                    _FullPaper2.AppendixC.Tables.Add()

                ElseIf node.Name = "CATINFO" Then
                    ' Only the first child of CATINFO is read. It is stored through CatinfoData,
                    ' which shares its field with Catinfo.
                    Dim child As XmlNode = node.FirstChild
                    Dim srContent As StringReader = New StringReader(child.OuterXml)
                    _CATINFO.CatinfoData = New DataSet
                    _CATINFO.CatinfoData.ReadXml(srContent)
                ElseIf node.Name = "CAT1" Then
                    Dim child As XmlNode = node.FirstChild
                    Dim srContent As StringReader = New StringReader(child.OuterXml)
                    _CAT1.Cat1 = New DataSet
                    _CAT1.Cat1.ReadXml(srContent)

                    ' The element is reparsed so that ChildNodes(2) is its third child. The second
                    ' child is skipped: given <CAT1><a/><b/><c/></CAT1>, Cat1 comes from a and
                    ' Cat1Place from c.
                    Dim xmlDocCat1 As New XmlDocument
                    xmlDocCat1.LoadXml(node.OuterXml)
                    child = xmlDocCat1.FirstChild.ChildNodes(2)
                    srContent = New StringReader(child.OuterXml)
                    _CAT1.Cat1Place = New DataSet
                    _CAT1.Cat1Place.ReadXml(srContent)

                ElseIf node.Name = "CAT2" Then
                    ' CAT2 to CAT9 all follow this pattern: only the first child is read, and an
                    ' element with no children throws on child.OuterXml.
                    Dim child As XmlNode = node.FirstChild
                    Dim srContent As StringReader = New StringReader(child.OuterXml)
                    _CAT2.Cat2Data = New DataSet
                    _CAT2.Cat2Data.ReadXml(srContent)

                ElseIf node.Name = "CAT3" Then
                    Dim child As XmlNode = node.FirstChild
                    Dim srContent As StringReader = New StringReader(child.OuterXml)
                    _CAT3.Cat3Data = New DataSet
                    _CAT3.Cat3Data.ReadXml(srContent)

                ElseIf node.Name = "CAT4" Then
                    Dim child As XmlNode = node.FirstChild
                    Dim srContent As StringReader = New StringReader(child.OuterXml)
                    _CAT4.Cat4Data = New DataSet
                    _CAT4.Cat4Data.ReadXml(srContent)

                ElseIf node.Name = "CAT5" Then
                    Dim child As XmlNode = node.FirstChild
                    Dim srContent As StringReader = New StringReader(child.OuterXml)
                    _CAT5.Cat5Data = New DataSet
                    _CAT5.Cat5Data.ReadXml(srContent)
                ElseIf node.Name = "CAT6" Then
                    Dim child As XmlNode = node.FirstChild
                    Dim srContent As StringReader = New StringReader(child.OuterXml)
                    _CAT6.Cat6Data = New DataSet
                    _CAT6.Cat6Data.ReadXml(srContent)
                ElseIf node.Name = "CAT7" Then
                    Dim child As XmlNode = node.FirstChild
                    Dim srContent As StringReader = New StringReader(child.OuterXml)
                    _CAT7.Cat7Data = New DataSet
                    _CAT7.Cat7Data.ReadXml(srContent)
                ElseIf node.Name = "CAT8" Then
                    Dim child As XmlNode = node.FirstChild
                    Dim srContent As StringReader = New StringReader(child.OuterXml)
                    _CAT8.Cat8Data = New DataSet
                    _CAT8.Cat8Data.ReadXml(srContent)
                ElseIf node.Name = "CAT9" Then
                    Dim child As XmlNode = node.FirstChild
                    Dim srContent As StringReader = New StringReader(child.OuterXml)
                    _CAT9.Cat9Data = New DataSet
                    _CAT9.Cat9Data.ReadXml(srContent)
                Else

                    ' The whole unrecognised node is read into a DataSet named after it, so
                    ' several unknown sections each keep their own entry.
                    Dim ds As DataSet = New DataSet(node.Name)
                    Dim sr As New StringReader(node.OuterXml)

                    ds.ReadXml(sr)

                    IntroDataSet.Add(ds)
                End If

                node = node.NextSibling
            Loop

            ' The shared list itself is returned, not a copy.
            Return listDataSet

        Catch ex As Exception
            ' Wraps every failure in one exception whose InnerException holds the real cause.
            Throw New Exception("Exception to DataSet From SolraRo Schema", ex)
        End Try
    End Function
End Class
