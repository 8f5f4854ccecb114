Option Explicit On
Option Infer On
Option Strict On

Imports Telbetra.Framework.Util
Namespace Types

   ''' <summary>
   ''' ZA, ...
   ''' </summary>
   Public NotInheritable Class TMPzaehler
      Implements ISimpleCloneable(Of TMPzaehler)

      ''' <summary>
      ''' Twelve Short fields with no validation, each limited to -32768..32767. With Option Strict
      ''' On, an incremented value has to go back through CShort, which throws OverflowException
      ''' past 32767 under VB's default integer checks.
      ''' </summary>
      Private m_iGrdMat As Short
      ''' <summary>
      ''' Each backing field starts at 0 on a new instance, because the class declares no
      ''' initializer or constructor, and each is read or written only through its matching property
      ''' below.
      ''' </summary>
      Private m_iArtNr As Short
      Private m_iZeit As Short
      Private m_iDetailAkt As Short
      Private m_iDetail As Short
      Private m_iSprTyp As Short
      Private m_iSprPreis As Short
      Private m_iHolzArt As Short
      Private m_iAnstr As Short
      Private m_iOberFl As Short
      Private m_iFarbe As Short
      Private m_iPrGrp As Short

      ''' <summary>
      ''' Every property here is a plain pass-through: the getter returns the backing field and the
      ''' setter stores the value unchanged, so a caller reads back exactly what it last wrote,
      ''' including negative numbers.
      ''' </summary>
      Public Property iGrdMat As Short
         Get
            Return m_iGrdMat
         End Get

         Set(value As Short)
            ' For example, setting iGrdMat to -5 and reading it returns -5; an Integer such as
            ' 40000 has to be narrowed with CShort before it reaches this setter under Option
            ' Strict, and that conversion throws before the field changes.
            m_iGrdMat = value
         End Set
      End Property

      Public Property iArtNr As Short
         Get
            Return m_iArtNr
         End Get

         Set(value As Short)
            m_iArtNr = value
         End Set
      End Property

      Public Property iZeit As Short
         Get
            Return m_iZeit
         End Get

         Set(value As Short)
            m_iZeit = value
         End Set
      End Property

      Public Property iDetailAkt As Short
         Get
            Return m_iDetailAkt
         End Get

         Set(value As Short)
            m_iDetailAkt = value
         End Set
      End Property

      Public Property iDetail As Short
         Get
            Return m_iDetail
         End Get

         Set(value As Short)
            m_iDetail = value
         End Set
      End Property

      Public Property iSprTyp As Short
         Get
            Return m_iSprTyp
         End Get

         Set(value As Short)
            m_iSprTyp = value
         End Set
      End Property

      Public Property iSprPreis As Short
         Get
            Return m_iSprPreis
         End Get

         Set(value As Short)
            m_iSprPreis = value
         End Set
      End Property

      Public Property iHolzArt As Short
         Get
            Return m_iHolzArt
         End Get

         Set(value As Short)
            m_iHolzArt = value
         End Set
      End Property

      Public Property iAnstr As Short
         Get
            Return m_iAnstr
         End Get

         Set(value As Short)
            m_iAnstr = value
         End Set
      End Property

      Public Property iOberFl As Short
         Get
            Return m_iOberFl
         End Get

         Set(value As Short)
            m_iOberFl = value
         End Set
      End Property

      Public Property iFarbe As Short
         Get
            Return m_iFarbe
         End Get

         Set(value As Short)
            m_iFarbe = value
         End Set
      End Property

      ''' <summary>
      ''' iPrGrp follows the same pattern as the other eleven properties, with no link between
      ''' fields, so each one can be set in any order.
      ''' </summary>
      Public Property iPrGrp As Short
         Get
            Return m_iPrGrp
         End Get

         Set(value As Short)
            m_iPrGrp = value
         End Set
      End Property

      ''' <summary>
      ''' Copies all twelve fields. A field left out here would start at 0 in the copy.
      ''' </summary>
      Public Function Clone() As TMPzaehler Implements ISimpleCloneable(Of TMPzaehler).Clone
         ' New gives every field 0, then the With block overwrites each one through the setters,
         ' which store the values unchanged.
         Dim ret As New TMPzaehler
         With ret
            ' Short is a value type, so each assignment copies the number itself, and later
            ' changes to either object's counters leave the other unchanged.
            .iGrdMat = iGrdMat
            .iArtNr = iArtNr
            .iZeit = iZeit
            .iDetailAkt = iDetailAkt
            .iDetail = iDetail
            .iSprTyp = iSprTyp
            .iSprPreis = iSprPreis
            .iHolzArt = iHolzArt
            .iAnstr = iAnstr
            .iOberFl = iOberFl
            .iFarbe = iFarbe
            .iPrGrp = iPrGrp
         End With

         ' The returned instance shares no state with the source, so callers may change the copy
         ' freely.
         Return ret
      End Function
   End Class
End Namespace
