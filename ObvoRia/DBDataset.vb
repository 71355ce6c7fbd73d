' Simple holder classes, each wrapping one or more DataSet references behind read/write properties
' with no logic of their own. DBUtil.GetDataSetFromXML creates and fills them while walking a
' loaded XML file: an ObjectMapping for each FULLPAPER element, a Contents for FULLPAPER2, and the
' Cat* classes for CATINFO and CAT1 through CAT9. The holders never copy or check what is
' assigned, so a caller reading a property gets the same DataSet instance the loader stored there.
Imports System.Data

Imports System.Windows.Forms

''' <summary>
''' Pairs the Objective dataset, read from a FULLPAPER element's first child, with the Index dataset
''' built from its next three children.
''' </summary>
Public Class ObjectMapping

    ''' <summary>
    ''' Holds exactly three tables in a fixed order: from the second, third and fourth child. A
    ''' child that yields no table gets an empty placeholder, so positions 0 to 2 always exist.
    ''' </summary>
    Public Property Index() As DataSet
        Get
            Return _Index
        End Get
        Set(ByVal value As DataSet)
            _Index = value
        End Set
    End Property

  
    Public Property Objective() As DataSet
        Get
            Return _Objective
        End Get
        Set(ByVal value As DataSet)
            _Objective = value
        End Set
    End Property

    Private _Objective As DataSet
    Private _Index As DataSet

End Class
''' <summary>
''' Filled from a FULLPAPER2 element. Content, Summary and AppendixA are read from its first three
''' children. AppendixB and AppendixC each get a dataset holding one empty table.
''' </summary>
Public Class Contents

    Public Property AppendixA() As DataSet
        Get
            Return _AppendixA
        End Get
        Set(ByVal value As DataSet)
            _AppendixA = value
        End Set
    End Property

    Public Property AppendixB() As DataSet
        Get
            Return _AppendixB
        End Get
        Set(ByVal value As DataSet)
            _AppendixB = value
        End Set
    End Property

    Public Property AppendixC() As DataSet
        Get
            Return _AppendixC
        End Get
        Set(ByVal value As DataSet)
            _AppendixC = value
        End Set
    End Property

    Public Property Content() As DataSet
        Get
            Return _Content
        End Get
        Set(ByVal value As DataSet)
            _Content = value
        End Set
    End Property

    Public Property Summary() As DataSet
        Get
            Return _Summary
        End Get
        Set(ByVal value As DataSet)
            _Summary = value
        End Set
    End Property

    Public Property Cat1() As DataSet
        Get
            Return _Cat1
        End Get
        Set(ByVal value As DataSet)
            _Cat1 = value
        End Set
    End Property

    Private _Content As DataSet
    Private _Summary As DataSet
    Private _AppendixA As DataSet
    Private _AppendixB As DataSet
    Private _AppendixC As DataSet
    Private _Cat1 As DataSet

   
End Class

''' <summary>
''' Both properties read and write the single _Catinfo field, so a value set through either one is
''' returned by the other.
''' </summary>
Public Class Catinfocontent

    Public Property CatinfoData() As DataSet
        Get
            Return _Catinfo
        End Get
        Set(ByVal value As DataSet)
            _Catinfo = value
        End Set
    End Property

    Public Property Catinfo() As DataSet
        Get
            Return _Catinfo
        End Get
        Set(ByVal value As DataSet)
            _Catinfo = value
        End Set
    End Property

    Private _Catinfo As DataSet

End Class

''' <summary>
''' Cat1 is read from a CAT1 element's first child and Cat1Place from its third child. Cat2Data here
''' uses its own _Cat2 field, independent of Cat2content.
''' </summary>
Public Class Cat1content

    Public Property Cat1() As DataSet
        Get
            Return _Cat1
        End Get
        Set(ByVal value As DataSet)
            _Cat1 = value
        End Set
    End Property


    Public Property Cat2Data() As DataSet
        Get
            Return _Cat2
        End Get
        Set(ByVal value As DataSet)
            _Cat2 = value
        End Set
    End Property

    Public Property Cat1Place() As DataSet
        Get
            Return _Cat1Place
        End Get
        Set(ByVal value As DataSet)
            _Cat1Place = value
        End Set
    End Property

    Private _Cat1 As DataSet
    Private _Cat2 As DataSet
    ''' <summary>
    ''' Backs Cat1Place.
    ''' </summary>
    Private _Cat1Place As DataSet


End Class

''' <summary>
''' This class and Cat3content to Cat9content each wrap one DataSet, filled from the first child of
''' the matching CATn element. Each load replaces that DataSet with a new one instead of merging
''' into it.
''' </summary>
Public Class Cat2content

    Public Property Cat2Data() As DataSet
        Get
            Return _Cat2
        End Get
        Set(ByVal value As DataSet)
            _Cat2 = value
        End Set
    End Property


    Private _Cat2 As DataSet

End Class


Public Class Cat3content

    Public Property Cat3Data() As DataSet
        Get
            Return _Cat3
        End Get
        Set(ByVal value As DataSet)
            _Cat3 = value
        End Set
    End Property


    Private _Cat3 As DataSet

End Class

Public Class Cat4content

    Public Property Cat4Data() As DataSet
        Get
            Return _Cat4
        End Get
        Set(ByVal value As DataSet)
            _Cat4 = value
        End Set
    End Property


    Private _Cat4 As DataSet

End Class

Public Class Cat5content

    Public Property Cat5Data() As DataSet
        Get
            Return _Cat5
        End Get
        Set(ByVal value As DataSet)
            _Cat5 = value
        End Set
    End Property


    Private _Cat5 As DataSet

End Class


Public Class Cat6content

    Public Property Cat6Data() As DataSet
        Get
            Return _Cat6
        End Get
        Set(ByVal value As DataSet)
            _Cat6 = value
        End Set
    End Property


    Private _Cat6 As DataSet

End Class

Public Class Cat7content

    Public Property Cat7Data() As DataSet
        Get
            Return _Cat7
        End Get
        Set(ByVal value As DataSet)
            _Cat7 = value
        End Set
    End Property


    Private _Cat7 As DataSet

End Class

Public Class Cat8content

    Public Property Cat8Data() As DataSet
        Get
            Return _Cat8
        End Get
        Set(ByVal value As DataSet)
            _Cat8 = value
        End Set
    End Property


    Private _Cat8 As DataSet

End Class

Public Class Cat9content

    Public Property Cat9Data() As DataSet
        Get
            Return _Cat9
        End Get
        Set(ByVal value As DataSet)
            _Cat9 = value
        End Set
    End Property


    Private _Cat9 As DataSet

End Class
