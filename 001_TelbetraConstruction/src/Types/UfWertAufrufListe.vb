' Holds one header record of ten plain values (Shorts, an Integer, a Boolean, a Single and a
' String). It has no serialization of its own, only property access and Clone. Clone copies every
' field into a new instance through the public setters. Only sVerstVar is guarded: it starts as
' String.Empty and its setter rejects Nothing, so it is never Nothing.
Namespace Types

   '-------------------------------------------------------------------------------------------------------------
   ' Description
   ' Allgemeine Kopfdaten fuer UF- und EG-Wert-Ermittlung
   '            - die UFWERT.DAT (Aufrufliste) entspricht
   '-------------------------------------------------------------------------------------------------------------
   '  Declarations
   Public NotInheritable Class UfWertAufrufListe
      Implements ISimpleCloneable(Of UfWertAufrufListe)

      ''' <summary>
      ''' The numeric fields start at 0 and bExist at False; nothing in this class links bExist to
      ''' iAnz or lStart, so each is set on its own.
      ''' </summary>
      Private m_iKombiNr As Short
      Private m_bExist As Boolean
      Private m_iAnz As Short
      Private m_lStart As Integer
      ''' <summary>
      ''' The four glass-thickness values are stored exactly as given; no code here compares minimum
      ''' with maximum or von with bis.
      ''' </summary>
      Private m_iMinGlasDicke As Short
      Private m_iMaxGlasDicke As Short
      Private m_iGlasDickeVon As Short
      Private m_iGlasDickeBis As Short
      Private m_eUf As Single
      ''' <summary>
      ''' Starts as String.Empty, and because the setter refuses Nothing, readers of sVerstVar can
      ''' use it without a null test.
      ''' </summary>
      Private m_sVerstVar As String = String.Empty

      Public Property iKombiNr() As Short
         Get
            Return m_iKombiNr
         End Get
         Set(ByVal Value As Short)
            m_iKombiNr = Value
         End Set
      End Property

      Public Property bExist() As Boolean
         Get
            Return m_bExist
         End Get
         Set(ByVal Value As Boolean)
            m_bExist = Value
         End Set
      End Property

      Public Property iAnz() As Short
         Get
            Return m_iAnz
         End Get
         Set(ByVal Value As Short)
            m_iAnz = Value
         End Set
      End Property

      Public Property lStart() As Integer
         Get
            Return m_lStart
         End Get
         Set(ByVal Value As Integer)
            m_lStart = Value
         End Set
      End Property

      Public Property iMinGlasDicke() As Short
         Get
            Return m_iMinGlasDicke
         End Get
         Set(ByVal Value As Short)
            m_iMinGlasDicke = Value
         End Set
      End Property

      Public Property iMaxGlasDicke() As Short
         Get
            Return m_iMaxGlasDicke
         End Get
         Set(ByVal Value As Short)
            m_iMaxGlasDicke = Value
         End Set
      End Property

      Public Property iGlasDickeVon() As Short
         Get
            Return m_iGlasDickeVon
         End Get
         Set(ByVal Value As Short)
            m_iGlasDickeVon = Value
         End Set
      End Property

      Public Property iGlasDickeBis() As Short
         Get
            Return m_iGlasDickeBis
         End Get
         Set(ByVal Value As Short)
            m_iGlasDickeBis = Value
         End Set
      End Property

      Public Property eUf() As Single
         Get
            Return m_eUf
         End Get
         Set(ByVal Value As Single)
            m_eUf = Value
         End Set
      End Property

      Public Property sVerstVar() As String
         Get
            Return m_sVerstVar
         End Get
         Set(ByVal Value As String)
            ' Refusing Nothing keeps the never-Nothing rule that the field initializer sets up; an
            ' empty string is still accepted.
            If Value Is Nothing Then Throw New System.ArgumentNullException("value")
            m_sVerstVar = Value
         End Set
      End Property

      ' Interface 'ISimpleCloneable(Of UfWertAufrufListe)'
      Public Function Clone() As UfWertAufrufListe Implements ISimpleCloneable(Of UfWertAufrufListe).Clone
         ' Copies all ten fields. Sharing the sVerstVar reference does not link the two objects,
         ' because strings are immutable and a later set only replaces the reference in one of
         ' them.
         Return New UfWertAufrufListe() With {.iKombiNr = Me.iKombiNr, _
                                                                  .bExist = Me.bExist, _
                                                                  .iAnz = Me.iAnz, _
                                                                  .lStart = Me.lStart, _
                                                                  .iMinGlasDicke = Me.iMinGlasDicke, _
                                                                  .iMaxGlasDicke = Me.iMaxGlasDicke, _
                                                                  .iGlasDickeVon = Me.iGlasDickeVon, _
                                                                  .iGlasDickeBis = Me.iGlasDickeBis, _
                                                                  .eUf = Me.eUf, _
                                                                  .sVerstVar = Me.sVerstVar}
      End Function
   End Class

End Namespace
