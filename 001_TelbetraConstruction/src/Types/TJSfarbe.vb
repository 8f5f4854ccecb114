' Holds a Short group value, a three-element Short array, five String properties and a two-element
' String array, and Clone yields a copy of them. The constructor passes both arrays to
' Utility.Initialize, with zero for iRGB and String.Empty for sBez. Every string setter throws on
' Nothing, and every string field starts empty. The array setters demand the exact length and copy
' elements in, and Clone copies array contents into the new instance's own arrays.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class TJSfarbe
    Implements ISimpleCloneable(Of TJSfarbe)

#Region " Constructors "

    Public Sub New()
        MyBase.New()
        ' CShort(0) gives the fill value the Short element type of m_iRGB; under Option Strict On
        ' the literal 0 is an Integer. Passing the field works the same as passing iRGB, because
        ' that getter returns this field.
        Utility.Initialize(Me.m_iRGB, CShort(0))
        ' New String array elements start as Nothing; String.Empty is passed as their value here.
        Utility.Initialize(Me.sBez, String.Empty)
    End Sub

#End Region

#Region " Public Properties "

    Public Property iFarbGrp As Short

    ''' <summary>
    ''' Length 3, upper bound 2. A three-element array such as {10, 20, 30} is copied in, while
    ''' length 2 or 4 throws ArgumentOutOfRangeException.
    ''' </summary>
    Private m_iRGB(2) As Short
    Public Property iRGB As Short()
        Get
            Return Me.m_iRGB
        End Get
        Set(value As Short())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            ElseIf Me.m_iRGB.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            Array.Copy(value, 0, Me.m_iRGB, 0, value.Length)
        End Set
    End Property

    Private m_sSkizze As String = String.Empty

    Private m_sKbez As String = String.Empty
    Public Property sKbez As String
        Get
            Return Me.m_sKbez
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            Me.m_sKbez = value
        End Set
    End Property

    ''' <summary>
    ''' Length 2. Only the array is checked for Nothing, not its elements, so an element that is
    ''' Nothing is copied as it stands.
    ''' </summary>
    Private m_sBez(1) As String
    Public Property sBez As String()
        Get
            Return Me.m_sBez
        End Get
        Set(value As String())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            ElseIf Me.m_sBez.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            Array.Copy(value, 0, Me.m_sBez, 0, value.Length)
        End Set
    End Property

    ''' <summary>
    ''' Like sKbez, sRalNr, sArtNr and sArtNrFormel, starts as String.Empty and rejects Nothing in
    ''' its setter.
    ''' </summary>
    Private m_sPreisFormel As String = String.Empty
    Public Property sPreisFormel As String
        Get
            Return Me.m_sPreisFormel
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            Me.m_sPreisFormel = value
        End Set
    End Property

    Private m_sRalNr As String = String.Empty
    Public Property sRalNr As String
        Get
            Return Me.m_sRalNr
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            Me.m_sRalNr = value
        End Set
    End Property

    Private m_sArtNr As String = String.Empty
    Public Property sArtNr As String
        Get
            Return Me.m_sArtNr
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            Me.m_sArtNr = value
        End Set
    End Property

    Private m_sArtNrFormel As String = String.Empty
    Public Property sArtNrFormel As String
        Get
            Return Me.m_sArtNrFormel
        End Get
        Set(value As String)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            Me.m_sArtNrFormel = value
        End Set
    End Property

#End Region

#Region " ISimpleCloneable "

    Public Function Clone() As TJSfarbe Implements ISimpleCloneable(Of TJSfarbe).Clone
        Dim result As New TJSfarbe
        result.iFarbGrp = Me.iFarbGrp
        ' Copies into the array the new instance created, so changing iRGB on one object leaves
        ' the other unchanged.
        Array.Copy(Me.iRGB, result.iRGB, Me.iRGB.Length)
        result.sKbez = Me.sKbez
        ' The result keeps its own sBez array, because the sBez setter copies values and never
        ' replaces the array.
        Utility.Clone(Me.sBez, result.sBez)
        result.sPreisFormel = Me.sPreisFormel
        result.sRalNr = Me.sRalNr
        result.sArtNr = Me.sArtNr
        result.sArtNrFormel = Me.sArtNrFormel
        Return result
    End Function

#End Region

End Class
End Namespace
