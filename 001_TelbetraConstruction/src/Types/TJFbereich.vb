' Holds a Char code, an echtkoord outline, two two-element Single arrays, a four-element Short
' array and several Short values, and Clone builds a copy of them. The array setters check the
' length and copy elements into fixed backing arrays. The tUmriss setter, by contrast, keeps the
' reference it is given. Clone therefore copies array elements and takes tUmriss.Clone for the
' outline instead of sharing the original object.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class TJFbereich
    Implements ISimpleCloneable(Of TJFbereich)

#Region " Constructors "

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " Public Properties "

    Public Property sKz As Char

    ''' <summary>
    ''' Starts as a new echtkoord, so the getter never returns Nothing. The setter rejects Nothing
    ''' but stores the caller's instance itself, so later changes the caller makes to that object
    ''' also show here.
    ''' </summary>
    Private m_tUmriss As New echtkoord
    Public Property tUmriss As echtkoord
        Get
            Return Me.m_tUmriss
        End Get
        Set(value As echtkoord)
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If

            Me.m_tUmriss = value
        End Set
    End Property

    ''' <summary>
    ''' This array and eKorrBrHo both have length 2. Each setter accepts only a two-element array
    ''' and copies its values into the existing array.
    ''' </summary>
    Private m_eKorrStdBrHo(1) As Single
    Public Property eKorrStdBrHo As Single()
        Get
            Return Me.m_eKorrStdBrHo
        End Get
        Set(value As Single())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            ElseIf Me.m_eKorrStdBrHo.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            Array.Copy(value, 0, Me.m_eKorrStdBrHo, 0, value.Length)
        End Set
    End Property

    Private m_eKorrBrHo(1) As Single
    Public Property eKorrBrHo As Single()
        Get
            Return Me.m_eKorrBrHo
        End Get
        Set(value As Single())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            ElseIf Me.m_eKorrBrHo.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            Array.Copy(value, 0, Me.m_eKorrBrHo, 0, value.Length)
        End Set
    End Property

    Public Property iSysAusf As Short

    Public Property iVermBasis As Short

    Public Property iBedArt As Short

    Public Property iBedSeite As Short

    Public Property iLieferArt As Short

    ''' <summary>
    ''' Length 4, and its setter copies values in the same way as the Single arrays above.
    ''' </summary>
    Private m_iIdNr(3) As Short
    Public Property iIdNr As Short()
        Get
            Return Me.m_iIdNr
        End Get
        Set(value As Short())
            If value Is Nothing Then
                Throw New ArgumentNullException("value")
            ElseIf Me.m_iIdNr.Length <> value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If

            Array.Copy(value, 0, Me.m_iIdNr, 0, value.Length)
        End Set
    End Property

    Public Property iIdx As Short

#End Region

#Region " ISimpleCloneable "

    Public Function Clone() As TJFbereich Implements ISimpleCloneable(Of TJFbereich).Clone
        Dim result As New TJFbereich
        result.sKz = Me.sKz
        ' Assigns the result of tUmriss.Clone instead of tUmriss itself, so the new instance does
        ' not hold the original's outline reference.
        result.tUmriss = Me.tUmriss.Clone
        ' Fills arrays that the new instance already owns. The backing arrays never change length,
        ' so copying Length elements always fits.
        Array.Copy(Me.eKorrStdBrHo, result.eKorrStdBrHo, Me.eKorrStdBrHo.Length)
        Array.Copy(Me.eKorrBrHo, result.eKorrBrHo, Me.eKorrBrHo.Length)
        result.iSysAusf = Me.iSysAusf
        result.iVermBasis = Me.iVermBasis
        result.iBedArt = Me.iBedArt
        result.iBedSeite = Me.iBedSeite
        result.iLieferArt = Me.iLieferArt
        Array.Copy(Me.iIdNr, result.iIdNr, Me.iIdNr.Length)
        result.iIdx = Me.iIdx
        Return result
    End Function

#End Region

End Class
End Namespace
