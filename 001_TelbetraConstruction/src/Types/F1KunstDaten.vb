' Holds one record of two Single values, Integer iLg and iAnz…/iPtr… pairs, several Short fields,
' three Boolean flags, a Byte and three strings. Every numeric and Boolean property stores its
' value unchecked, while the three strings start as String.Empty and refuse Nothing. No
' constructor is declared, so a new instance starts with numbers at zero, flags False and strings
' empty. Clone copies all twenty values through the setters into a new instance.
Imports Telbetra.Construction.Browsable

Namespace Types
  Public NotInheritable Class F1KunstDaten : Implements ISimpleCloneable(Of F1KunstDaten)

#Region " Fields "
    ''' <summary>
    ''' This class does not compute bIxOk from eIxSoll and eIxIst; it stores whatever is assigned to
    ''' each of the three.
    ''' </summary>
    Private m_eIxSoll As Single
    Private m_eIxIst As Single
    Private m_iLg As Integer
    ''' <summary>
    ''' The StzW and Bgrp pairs are Integer, while iAnz and iPtr below are Short, so the Short pair
    ''' is limited to -32768 to 32767.
    ''' </summary>
    Private m_iAnzStzW As Integer
    Private m_iPtrStzW As Integer
    Private m_iAnzBgrp As Integer
    Private m_iPtrBgrp As Integer
    Private m_bIxOk As Boolean
    Private m_iAnz As Short
    Private m_iPtr As Short
    Private m_iOrdner As Short
    Private m_iWas As Short
    ''' <summary>
    ''' iVon and iBis are stored independently; nothing here requires iVon to be at most iBis.
    ''' </summary>
    Private m_iVon As Short
    Private m_iBis As Short
    Private m_bAktiv As Boolean
    Private m_bOffen As Boolean
    ''' <summary>
    ''' This is a Byte, so values are limited to 0 to 255.
    ''' </summary>
    Private m_yLageVerw As Byte

    ''' <summary>
    ''' The String.Empty start values, together with the setters' Nothing checks, mean the string
    ''' getters never return Nothing.
    ''' </summary>
    Private m_sKbez As String = String.Empty
    Private m_sBez As String = String.Empty
    Private m_sSonder As String = String.Empty
#End Region

#Region " Ctor "
#End Region

#Region " Properties "
    Public Property eIxSoll() As Single
      Get
        Return m_eIxSoll
      End Get
      Set(ByVal value As Single)
        m_eIxSoll = value
      End Set
    End Property
    Public Property eIxIst() As Single
      Get
        Return m_eIxIst
      End Get
      Set(ByVal value As Single)
        m_eIxIst = value
      End Set
    End Property
    Public Property iLg() As Integer
      Get
        Return m_iLg
      End Get
      Set(ByVal value As Integer)
        m_iLg = value
      End Set
    End Property
    Public Property iAnzStzW() As Integer
      Get
        Return m_iAnzStzW
      End Get
      Set(ByVal value As Integer)
        m_iAnzStzW = value
      End Set
    End Property
    Public Property iPtrStzW() As Integer
      Get
        Return m_iPtrStzW
      End Get
      Set(ByVal value As Integer)
        m_iPtrStzW = value
      End Set
    End Property
    Public Property iAnzBgrp() As Integer
      Get
        Return m_iAnzBgrp
      End Get
      Set(ByVal value As Integer)
        m_iAnzBgrp = value
      End Set
    End Property
    Public Property iPtrBgrp() As Integer
      Get
        Return m_iPtrBgrp
      End Get
      Set(ByVal value As Integer)
        m_iPtrBgrp = value
      End Set
    End Property
    Public Property bIxOk() As Boolean
      Get
        Return m_bIxOk
      End Get
      Set(ByVal value As Boolean)
        m_bIxOk = value
      End Set
    End Property
    Public Property iAnz() As Short
      Get
        Return m_iAnz
      End Get
      Set(ByVal value As Short)
        m_iAnz = value
      End Set
    End Property
    Public Property iPtr() As Short
      Get
        Return m_iPtr
      End Get
      Set(ByVal value As Short)
        m_iPtr = value
      End Set
    End Property
    Public Property iOrdner() As Short
      Get
        Return m_iOrdner
      End Get
      Set(ByVal value As Short)
        m_iOrdner = value
      End Set
    End Property
    Public Property iWas() As Short
      Get
        Return m_iWas
      End Get
      Set(ByVal value As Short)
        m_iWas = value
      End Set
    End Property
    Public Property iVon() As Short
      Get
        Return m_iVon
      End Get
      Set(ByVal value As Short)
        m_iVon = value
      End Set
    End Property
    Public Property iBis() As Short
      Get
        Return m_iBis
      End Get
      Set(ByVal value As Short)
        m_iBis = value
      End Set
    End Property
    Public Property bAktiv() As Boolean
      Get
        Return m_bAktiv
      End Get
      Set(ByVal value As Boolean)
        m_bAktiv = value
      End Set
    End Property
    Public Property bOffen() As Boolean
      Get
        Return m_bOffen
      End Get
      Set(ByVal value As Boolean)
        m_bOffen = value
      End Set
    End Property
    Public Property yLageVerw() As Byte
      Get
        Return m_yLageVerw
      End Get
      Set(ByVal value As Byte)
        m_yLageVerw = value
      End Set
    End Property
    Public Property sKbez() As String
      Get
        Return m_sKbez
      End Get
      Set(ByVal value As String)
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        Else
          m_sKbez = value
        End If
      End Set
    End Property
    Public Property sBez() As String
      Get
        Return m_sBez
      End Get
      Set(ByVal value As String)
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        Else
          m_sBez = value
        End If
      End Set
    End Property
    Public Property sSonder() As String
      Get
        Return m_sSonder
      End Get
      Set(ByVal value As String)
        If (value Is Nothing) Then
          Throw New ArgumentNullException("value")
        Else
          m_sSonder = value
        End If
      End Set
    End Property
#End Region

#Region " Methods "
    ''' <summary>
    ''' Going through the setters runs the string Nothing checks again. The strings are shared,
    ''' which is harmless because .NET strings are immutable.
    ''' </summary>
    Public Function Clone() As F1KunstDaten Implements ISimpleCloneable(Of F1KunstDaten).Clone
      Dim retValue As New F1KunstDaten

      retValue.eIxSoll = Me.eIxSoll
      retValue.eIxIst = Me.eIxIst
      retValue.iLg = Me.iLg
      retValue.iAnzStzW = Me.iAnzStzW
      retValue.iPtrStzW = Me.iPtrStzW
      retValue.iAnzBgrp = Me.iAnzBgrp
      retValue.iPtrBgrp = Me.iPtrBgrp
      retValue.bIxOk = Me.bIxOk
      retValue.iAnz = Me.iAnz
      retValue.iPtr = Me.iPtr
      retValue.iOrdner = Me.iOrdner
      retValue.iWas = Me.iWas
      retValue.iVon = Me.iVon
      retValue.iBis = Me.iBis
      retValue.bAktiv = Me.bAktiv
      retValue.bOffen = Me.bOffen
      retValue.yLageVerw = Me.yLageVerw

      retValue.sKbez = Me.sKbez
      retValue.sBez = Me.sBez
      retValue.sSonder = Me.sSonder

      Return retValue
    End Function
#End Region

  End Class
End Namespace
