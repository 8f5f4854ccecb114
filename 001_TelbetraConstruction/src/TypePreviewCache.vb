' Keeps one list of TypePreviewOut arrays, with add, indexed read, remove-at, clear and
' enumeration all working on that same list. Add is the only way in and rejects Nothing, so
' enumeration never yields Nothing.
Imports Telbetra.Construction.Gateways.Business.Window
Imports Telbetra.Framework

Public Class TypePreviewCache
    Inherits Singleton(Of TypePreviewCache)
    Implements System.Collections.Generic.IEnumerable(Of TypePreviewOut())

#Region "Construction"
    ''' <summary>
    ''' Private, so no code outside the class can create an instance.
    ''' </summary>
    Private Sub New()

    End Sub
#End Region

#Region "CodeSense Data Member"
    Private m_Items As New List(Of TypePreviewOut())
#End Region

#Region "Code Sense Commands"
    Private ReadOnly Property Items() As List(Of TypePreviewOut())
        Get
            Return Me.m_Items
        End Get
    End Property

    Public ReadOnly Property Count() As Integer
        Get
            Return Me.Items.Count
        End Get
    End Property

    Public Sub Add(ByVal item As TypePreviewOut())
        If (item Is Nothing) Then
            Throw New ArgumentNullException("item")
        End If

        Me.Items.Add(item)
    End Sub

    ''' <summary>
    ''' The index must be from 0 to Count-1, or List throws ArgumentOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As TypePreviewOut()
        Get
            Return Me.Items(index)
        End Get
    End Property

    ''' <summary>
    ''' Removing shifts every later entry down one. With three entries, RemoveAt(0) moves the old
    ''' index 2 to index 1.
    ''' </summary>
    Public Sub Remove(ByVal index As Integer)
        Me.Items.RemoveAt(index)
    End Sub

    Public Sub Clear()
        Me.Items.Clear()
    End Sub

    Public Function GetEnumerator() As System.Collections.Generic.IEnumerator(Of TypePreviewOut()) Implements System.Collections.Generic.IEnumerable(Of TypePreviewOut()).GetEnumerator
        Return Me.Items.GetEnumerator()
    End Function

    Public Function GetEnumerator1() As System.Collections.IEnumerator
        Return Me.Items.GetEnumerator()
    End Function

    ''' <summary>
    ''' The non-generic interface sends its calls through GetEnumerator1 to the same list
    ''' enumerator.
    ''' </summary>
    Private Function System_Collections_IEnumerable_GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return Me.GetEnumerator1()
    End Function
#End Region

End Class
