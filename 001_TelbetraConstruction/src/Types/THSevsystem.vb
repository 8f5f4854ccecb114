' Holds one record of a character, two fixed-width texts, three Int16 values, a Boolean, a
' nine-slot array of THSevsysteil records and two strings in sDruckText; it offers only
' ISimpleCloneable, with no byte-array conversion. The field declarations allocate both arrays
' before the constructor passes them to Utility.Initialize. The array setters copy into that
' storage, so the array lengths never change. Clone creates a fresh instance, copies the scalar
' fields, rebuilds the texts and hands both arrays to Utility.Clone.
Option Strict On
Option Explicit On 

Namespace Types
Public NotInheritable Class THSevsystem
    Implements ISimpleCloneable(Of THSevsystem)

#Region " Konstruktor "

    Public Sub New()
        MyBase.New()
        ' Called with no fill value, unlike the string array on the next line, which is passed
        ' String.Empty.
        Utility.Initialize(stk)
        Utility.Initialize(sDruckText, String.Empty)
    End Sub

#End Region ' Konstruktor

#Region " private Daten "

    Private m_sKz As Char               'int  (TYP=D)
    Private m_bez As New text.FixedString(11)       'fix  (TYP=C)
    Private m_sLangbez As New text.FixedString(30)  'fix  (TYP=C)
    Private m_iIdxRsys As Int16         'int  (TYP=I)
    Private m_iLieferArt As Int16       'int  (TYP=I)
    Private m_anzq As Int16             'int  (TYP=I)
    Private m_bBldAusRahmensystem As Boolean    'boo  (TYP=L)
    ''' <summary>
    ''' Upper bound 8 gives nine slots, indices 0 to 8. As an array of class instances it has every
    ''' slot Nothing right after allocation, before the constructor passes it to Utility.Initialize.
    ''' </summary>
    <VBFixedArray(8)> Private m_stk(8) As THSevsysteil   'str Arr [0..8] of THSevsysteil
    <VBFixedArray(1)> Private m_sDruckText(1) As String  'fix Arr [0..1]

#End Region ' private Daten

#Region " Satz-Felder "

    Public Property sKz() As Char
        Get
            Return m_sKz
        End Get
        Set(ByVal Value As Char)
            m_sKz = Value
        End Set
    End Property

    Public Property bez() As text.FixedString
        Get
            Return m_bez
        End Get
        Set(ByVal Value As text.FixedString)
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            ' Rebuilds the text at the field's current Length from Value, so the field never holds
            ' the caller's instance.
            m_bez = New Text.FixedString(m_bez.Length, Value)
        End Set
    End Property

    Public Property sLangbez() As Text.FixedString
        Get
            Return m_sLangbez
        End Get
        Set(ByVal Value As Text.FixedString)
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            m_sLangbez = New Text.FixedString(m_sLangbez.Length, Value)
        End Set
    End Property

    Public Property iIdxRsys() As Int16
        Get
            Return m_iIdxRsys
        End Get
        Set(ByVal Value As Int16)
            m_iIdxRsys = Value
        End Set
    End Property

    Public Property iLieferArt() As Int16
        Get
            Return m_iLieferArt
        End Get
        Set(ByVal Value As Int16)
            m_iLieferArt = Value
        End Set
    End Property

    Public Property anzq() As Int16
        Get
            Return m_anzq
        End Get
        Set(ByVal Value As Int16)
            m_anzq = Value
        End Set
    End Property

    Public Property bBldAusRahmensystem() As Boolean
        Get
            Return m_bBldAusRahmensystem
        End Get
        Set(ByVal Value As Boolean)
            m_bBldAusRahmensystem = Value
        End Set
    End Property

    ''' <summary>
    ''' The getter returns the internal array, so callers can reach and change the THSevsysteil
    ''' objects in it directly.
    ''' </summary>
    Public Property stk() As THSevsysteil()
        Get
            Return m_stk
        End Get
        Set(ByVal Value As THSevsysteil())
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_stk.Length <> Value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            ' Array.Copy on an array of class instances copies references. After this set, the
            ' slots point to the caller's THSevsysteil objects rather than to copies.
            Array.Copy(Value, m_stk, Value.Length)
        End Set
    End Property

    Public Property sDruckText() As String()
        Get
            Return m_sDruckText
        End Get
        Set(ByVal Value As String())
            If Value Is Nothing Then
                Throw New ArgumentNullException("value")
            End If
            If m_sDruckText.Length <> Value.Length Then
                Throw New ArgumentOutOfRangeException("value")
            End If
            Array.Copy(Value, m_sDruckText, Value.Length)
        End Set
    End Property

#End Region ' Satz-Felder

#Region " ISimpleCloneable(Of THSevsystem) "

#Region " Clone "

    Public Function Clone() As THSevsystem Implements ISimpleCloneable(Of THSevsystem).Clone
        Dim target As New THSevsystem
        target.sKz = sKz
        target.bez = bez.Clone
        target.sLangbez = sLangbez.Clone
        target.iIdxRsys = iIdxRsys
        target.iLieferArt = iLieferArt
        target.anzq = anzq
        target.bBldAusRahmensystem = bBldAusRahmensystem
        ' stk is handed to Utility.Clone rather than Array.Copy, which for these object elements
        ' would only copy references.
        Utility.Clone(stk, target.stk)
        Utility.Clone(sDruckText, target.sDruckText)
        Return target
    End Function

#End Region ' Clone

#End Region ' ISimpleCloneable(Of THSevsystem)

End Class ' THSevsystem
End Namespace
