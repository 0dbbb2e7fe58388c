' Stand-in for dotnetCHARTING: Element, Series, SeriesCollection and the enums that 001's chart pages name.
Imports System.Drawing

Public Enum ImageFormat
    Png
End Enum

Public Enum ChartType
    Combo
    Pies
End Enum

Public Enum SeriesType
    Bar
    StackedBar
    Pie
    Pies
End Enum

Public Enum PieLabelMode
    Outside
    YPercent
End Enum

''' <summary>One value of a series: its label, Y value and colour.</summary>
Public Class Element
    Public Property Name As String = ""
    Public Property YValue As Double
    Public Property Color As Color = Color.Empty
    Public Property ShowValue As Boolean
    ''' <summary>0 (opaque) to 100 (invisible).</summary>
    Public Property Transparency As Integer
End Class

Public Class ElementCollection
    Inherits List(Of Element)
End Class

Public Class Series
    Private m_eType As SeriesType
    Friend TypeSet As Boolean

    Public Property Name As String = ""
    Public ReadOnly Property DefaultElement As New Element
    Public ReadOnly Property Elements As New ElementCollection

    Public Property Type As SeriesType
        Get
            Return m_eType
        End Get
        Set(value As SeriesType)
            m_eType = value
            TypeSet = True
        End Set
    End Property
End Class

Public Class SeriesCollection
    Inherits List(Of Series)

    Public Overloads Sub Add(ByVal oSeriesCollection As SeriesCollection)
        AddRange(oSeriesCollection)
    End Sub
End Class
