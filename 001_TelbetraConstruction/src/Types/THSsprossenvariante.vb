' Holds one variant record and can produce an independent copy of it. The record has a 30-wide
' FixedString name, a Char, three Single measures, a set of Int16 numbers and a two-entry
' print-text array. The only rules enforced are in the setters of sBez and sDruckText. The Int16,
' Single and Char setters store any value unchecked. Clone goes through the public setters, so a
' copy passes the same width rewrap and length check as any other caller.
Imports Telbetra.Construction.Text

Namespace Types
  Public NotInheritable Class THSsprossenvariante
     Implements ISimpleCloneable(Of THSsprossenvariante)
#Region "Fields"
     Private m_iVarNr As Int16
     Private m_iVarNrAlu As Int16
     ''' <summary>
     ''' Width 30, which the sBez setter reuses.
     ''' </summary>
     Private m_sBez As New FixedString(30)
     Private m_typ As Char
     Private m_breite As Single
     Private m_eUrBreite As Single
     Private m_stegbreite As Single
     ''' <summary>
     ''' Like the other Int16 fields, this accepts any value from -32768 to 32767. Nothing here
     ''' checks its range or how it relates to the other fields.
     ''' </summary>
     Private m_qptr1 As Int16
     Private m_qptr2 As Int16
     Private m_ptr As Int16
     Private m_iSteg As Int16
     Private m_iSprVarAlu As Int16
     Private m_iSeriePtr As Int16
     Private m_iAnzSerie As Int16
     ''' <summary>
     ''' Upper bound 1, so two elements.
     ''' </summary>
     Private m_sDruckText(1) As String
#End Region ' Fields

#Region "Constructors/Destructors/Finalizers"
     Public Sub New()
        ' Prepares the print-text array before the getter can return it.
        Utility.Initialize(Me.sDruckText, String.Empty)
     End Sub ' New
#End Region ' Constructors/Destructors/Finalizers

#Region "Properties"
     Public Property iVarNr() As Int16
        Get
           Return Me.m_iVarNr
        End Get
        Set(ByVal value As Int16)
           Me.m_iVarNr = value
        End Set
     End Property ' iVarNr

     Public Property iVarNrAlu() As Int16
        Get
           Return Me.m_iVarNrAlu
        End Get
        Set(ByVal value As Int16)
           Me.m_iVarNrAlu = value
        End Set
     End Property ' iVarNrAlu

     Public Property sBez() As FixedString
        Get
           Return Me.m_sBez
        End Get
        Set(ByVal value As FixedString)
           If value Is Nothing Then
              Throw New ArgumentNullException("value")
           End If ' If value Is Nothing Then

           ' The width comes from the current field, not from the value, so it stays 30.
           Me.m_sBez = New FixedString(Me.m_sBez.Length, value)
        End Set
     End Property ' sBez

     Public Property typ() As Char
        Get
           Return Me.m_typ
        End Get
        Set(ByVal value As Char)
           Me.m_typ = value
        End Set
     End Property ' typ

     Public Property breite() As Single
        Get
           Return Me.m_breite
        End Get
        Set(ByVal value As Single)
           Me.m_breite = value
        End Set
     End Property ' breite

     Public Property eUrBreite() As Single
        Get
           Return Me.m_eUrBreite
        End Get
        Set(ByVal value As Single)
           Me.m_eUrBreite = value
        End Set
     End Property ' eUrBreite

     Public Property stegbreite() As Single
        Get
           Return Me.m_stegbreite
        End Get
        Set(ByVal value As Single)
           Me.m_stegbreite = value
        End Set
     End Property ' stegbreite

     Public Property qptr1() As Int16
        Get
           Return Me.m_qptr1
        End Get
        Set(ByVal value As Int16)
           Me.m_qptr1 = value
        End Set
     End Property ' qptr1

     Public Property qptr2() As Int16
        Get
           Return Me.m_qptr2
        End Get
        Set(ByVal value As Int16)
           Me.m_qptr2 = value
        End Set
     End Property ' qptr2

     Public Property ptr() As Int16
        Get
           Return Me.m_ptr
        End Get
        Set(ByVal value As Int16)
           Me.m_ptr = value
        End Set
     End Property ' ptr

     Public Property iSteg() As Int16
        Get
           Return Me.m_iSteg
        End Get
        Set(ByVal value As Int16)
           Me.m_iSteg = value
        End Set
     End Property ' iSteg

     Public Property iSprVarAlu() As Int16
        Get
           Return Me.m_iSprVarAlu
        End Get
        Set(ByVal value As Int16)
           Me.m_iSprVarAlu = value
        End Set
     End Property ' iSprVarAlu

     Public Property iSeriePtr() As Int16
        Get
           Return Me.m_iSeriePtr
        End Get
        Set(ByVal value As Int16)
           Me.m_iSeriePtr = value
        End Set
     End Property ' iSeriePtr

     Public Property iAnzSerie() As Int16
        Get
           Return Me.m_iAnzSerie
        End Get
        Set(ByVal value As Int16)
           Me.m_iAnzSerie = value
        End Set
     End Property ' iAnzSerie

     Public Property sDruckText() As String()
        Get
           ' Returns the internal array itself, so writing an element through it changes this
           ' instance directly.
           Return Me.m_sDruckText
        End Get
        Set(ByVal value() As String)
           If value Is Nothing Then
              Throw New ArgumentNullException("value")
           End If ' If value Is Nothing Then

           ' Example: passing a three-element array gives 2 <> 3 and throws before anything is
           ' copied.
           If Me.m_sDruckText.Length <> value.Length Then
              Throw New ArgumentOutOfRangeException("value")
           End If ' If Me.m_sDruckText.Length <> value.Length Then

           ' The element copy keeps the same array object that earlier getter calls returned.
           Array.Copy(value, Me.m_sDruckText, value.Length)
        End Set
     End Property ' sDruckText
#End Region ' Properties

#Region "Methods"
     Public Function Clone() As THSsprossenvariante Implements ISimpleCloneable(Of THSsprossenvariante).Clone
        Dim clonedVersion As New THSsprossenvariante
        clonedVersion.iVarNr = Me.iVarNr
        clonedVersion.iVarNrAlu = Me.iVarNrAlu
        ' The setter copies sBez.Clone again into a width-30 FixedString.
        clonedVersion.sBez = Me.sBez.Clone
        clonedVersion.typ = Me.typ
        clonedVersion.breite = Me.breite
        clonedVersion.eUrBreite = Me.eUrBreite
        clonedVersion.stegbreite = Me.stegbreite
        clonedVersion.qptr1 = Me.qptr1
        clonedVersion.qptr2 = Me.qptr2
        clonedVersion.ptr = Me.ptr
        clonedVersion.iSteg = Me.iSteg
        clonedVersion.iSprVarAlu = Me.iSprVarAlu
        clonedVersion.iSeriePtr = Me.iSeriePtr
        clonedVersion.iAnzSerie = Me.iAnzSerie
        ' The clone's constructor has already allocated its sDruckText array, so this copies into
        ' it instead of replacing it.
        Utility.Clone(Me.sDruckText, clonedVersion.sDruckText)
        Clone = clonedVersion
     End Function ' Clone
#End Region ' Methods

  End Class
End Namespace
