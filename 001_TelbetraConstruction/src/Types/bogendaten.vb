' Holds the working values for one arc calculation: centre point, outer and inner radius, two
' five-element angle arrays, a free width, and the start points of the outer and inner arc. It
' lives in memory only, without serialization. Clone produces a copy that gets its own arrays and
' passes both points through their Clone method.
Option Explicit On
Option Infer Off
Option Strict On

Namespace Types

''' <summary>
''' Aktuelle Bogendaten zur Berechnung.
''' </summary>
Public NotInheritable Class bogendaten
    Implements ISimpleCloneable(Of bogendaten)

#Region "Members"
    Private m_mpx As Single
    Private m_mpy As Single
    Private m_aussenrad As Single
    Private m_innenrad As Single
    ''' <summary>
    ''' Declared with upper bound 4, so each array holds five elements with indices 0 to 4; the
    ''' setters below keep that length fixed.
    ''' </summary>
    Private m_i(4) As Single
    Private m_a(4) As Single
    Private m_ofw As Single
    Private m_tAussen As New echtkoord
    Private m_tInnen As New echtkoord
#End Region ' Members

#Region "Construction/Destruction"
    Public Sub New()
        ' Goes through the getters, so Initialize receives the instance's own arrays.
        Initialize(i, 0.0F)
        Initialize(a, 0.0F)
    End Sub
#End Region ' Construction/Destruction

#Region "Properties"
    ''' <summary>
    ''' Mittelpunkt x.
    ''' </summary>
    Public Property mpx() As Single
        Get
            Return m_mpx
        End Get
        Set(value As Single)
            m_mpx = value
        End Set
    End Property

    ''' <summary>
    ''' Mittelpunkt y.
    ''' </summary>
    Public Property mpy() As Single
        Get
            Return m_mpy
        End Get
        Set(value As Single)
            m_mpy = value
        End Set
    End Property

    ''' <summary>
    ''' Aussenradius.
    ''' </summary>
    Public Property aussenrad() As Single
        Get
            Return m_aussenrad
        End Get
        Set(value As Single)
            m_aussenrad = value
        End Set
    End Property

    ''' <summary>
    ''' Innenradius.
    ''' </summary>
    Public Property innenrad() As Single
        Get
            Return m_innenrad
        End Get
        Set(value As Single)
            m_innenrad = value
        End Set
    End Property

    ''' <summary>
    ''' Innenwinkel. (Alter Arbeitsparameter).
    ''' </summary>
    Public Property i() As Single()
        Get
            ' Returns the live array, so a caller writing to an element changes this object
            ' directly.
            Return m_i
        End Get
        Set(value As Single())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' A replacement must have exactly five elements. A four-element array, for example,
            ' throws ArgumentOutOfRangeException and nothing is copied.
            If m_i.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            ' Copies the values into the existing array rather than replacing it, so array
            ' references already handed out by the getter still point at this object's data.
            Array.Copy(value, m_i, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Außenwinkel. (Alter Arbeitsparameter).
    ''' </summary>
    Public Property a() As Single()
        Get
            Return m_a
        End Get
        Set(value As Single())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_a.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_a, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Freie Weite. (Alter Arbeitsparameter).
    ''' </summary>
    Public Property ofw() As Single
        Get
            Return m_ofw
        End Get
        Set(value As Single)
            m_ofw = value
        End Set
    End Property

    ''' <summary>
    ''' Startpunkt des Außenbogens.
    ''' </summary>
    Public Property tAussen() As echtkoord
        Get
            Return m_tAussen
        End Get
        Set(value As echtkoord)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            ' Stores the caller's object itself, so later changes to it show up here.
            m_tAussen = value
        End Set
    End Property

    ''' <summary>
    ''' Startpunkt des Innenbogens.
    ''' </summary>
    Public Property tInnen() As echtkoord
        Get
            Return m_tInnen
        End Get
        Set(value As echtkoord)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_tInnen = value
        End Set
    End Property
#End Region ' Properties

#Region "ISimpleCloneable(Of bogendaten)"
    Public Function Clone() As bogendaten Implements ISimpleCloneable(Of bogendaten).Clone
        Dim newObject As New bogendaten

        newObject.mpx = mpx
        newObject.mpy = mpy
        newObject.aussenrad = aussenrad
        newObject.innenrad = innenrad
        ' Copies into the arrays that the new object created for itself, so the copy and the
        ' source never share an array.
        Array.Copy(i, newObject.i, i.Length)
        Array.Copy(a, newObject.a, a.Length)
        newObject.ofw = ofw
        ' The points are passed through their Clone method rather than shared as references.
        newObject.tAussen = tAussen.Clone()
        newObject.tInnen = tInnen.Clone()

        Return newObject
    End Function
#End Region ' ISimpleCloneable(Of bogendaten)

End Class

End Namespace
