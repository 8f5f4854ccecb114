' Holds six Short values and two fixed-length arrays, and Clone yields a copy that shares no array
' with the original. Each backing array lives as long as the object does. The array setters copy
' incoming elements into it instead of replacing it, and Clone copies elements into the arrays the
' new instance already owns.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.IO

Namespace Types
Public NotInheritable Class TJFbenutzereingabe
    Implements ISimpleCloneable(Of TJFbenutzereingabe)

#Region " Constructors "

    Public Sub New()
        MyBase.New()
    End Sub

#End Region

#Region " Public Properties "

    ''' <summary>
    ''' Length 2, because the upper bound is 1. The setter rejects Nothing and any other length,
    ''' then copies the values. The caller's array is never kept, and the getter always returns this
    ''' same array, whose elements callers may change directly.
    ''' </summary>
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

    Public Property iDefault As Short

    Public Property iBedArt As Short

    Public Property iBedSeite As Short

    Public Property iLieferArt As Short

    ''' <summary>
    ''' Length 4, upper bound 3. Assigning an array of length 3 or 5 throws
    ''' ArgumentOutOfRangeException; an array of length 4 is copied element by element.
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

#End Region

#Region " ISimpleCloneable "

    Public Function Clone() As TJFbenutzereingabe Implements ISimpleCloneable(Of TJFbenutzereingabe).Clone
        Dim result As New TJFbenutzereingabe
        ' Copies into result's own array rather than assigning it. Both arrays have the same fixed
        ' length, so the whole range fits.
        Array.Copy(Me.eKorrBrHo, result.eKorrBrHo, Me.eKorrBrHo.Length)
        result.iSysAusf = Me.iSysAusf
        result.iVermBasis = Me.iVermBasis
        result.iDefault = Me.iDefault
        result.iBedArt = Me.iBedArt
        result.iBedSeite = Me.iBedSeite
        result.iLieferArt = Me.iLieferArt
        Array.Copy(Me.iIdNr, result.iIdNr, Me.iIdNr.Length)
        Return result
    End Function

#End Region

End Class
End Namespace
