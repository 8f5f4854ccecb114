' Holds the commercial record for one wood type: three Double values, Single arrays of fixed
' length, an RGB triple with its own flag, pointer and count Shorts, and strings that must not be
' null. Each array field is created once, here or in the constructor, and is never replaced. The
' getters hand out that array itself, and the setters copy values into it. Because of this, every
' array keeps the length it had at construction, and a caller's array is never kept by the object.
' Clone builds a new instance through the constructor, so its arrays already exist and are filled
' by copying rather than shared.
Option Explicit On
Option Infer On
Option Strict On


Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Util

Namespace Types

   ''' <summary>
   ''' Kaufmännische Abbildung der Holzart.
   ''' 
   ''' Kaufmännische Abbildung, eher Verwaltungsaspekte.
   ''' Beinhaltet Verweise auf TMPpoberflaeche und TMPpalette
   ''' </summary>
   Public NotInheritable Class TMPholzart
      Implements ISimpleCloneable(Of TMPholzart)

      Private m_dUf As Double
      Private m_dGewicht As Double
      Private m_dPreis As Double

      ''' <summary>
      ''' New Single(17) gives 18 elements (indices 0 to 17), and the eLfm setter accepts only
      ''' arrays of exactly that length.
      ''' </summary>
      Private m_eLfm As Single() = New Single(17) {}
      Private m_eLfmPL As Single
      ''' <summary>
      ''' Fourteen elements, indices 0 to 13.
      ''' </summary>
      Private m_eCbm As Single() = New Single(13) {}
      Private m_eCbmKantel As Single

      ''' <summary>
      ''' Three Short slots, indices 0 to 2. No code in this class ties them to bRGBda, so each must
      ''' be set on its own.
      ''' </summary>
      Private m_iRGB As Short() = New Short(2) {}
      Private m_bRGBda As Boolean

      Private m_iAptr As Short
      Private m_iAanz As Short
      Private m_iTptr As Short
      Private m_iTanz As Short

      Private m_sKbez As String = String.Empty
      Private m_sBez As String = String.Empty
      Private m_sGrdHolzArt As String = String.Empty
      Private m_sGrdHolzArtBez As String = String.Empty
      ''' <summary>
      ''' Two print text slots, indices 0 and 1.
      ''' </summary>
      Private m_sDruckText As String() = New String(1) {}

      Public Sub New()
         ' Each array is reached through its getter, so Utility.Initialize receives the same
         ' instance the field holds, together with the zero or empty value for its element type.
         Utility.Initialize(eLfm, 0.0F)
         Utility.Initialize(eCbm, 0.0F)
         Utility.Initialize(iRGB, CShort(0))
         Utility.Initialize(sDruckText, String.Empty)
      End Sub

      Public Property dUf As Double
         Get
            Return m_dUf
         End Get

         Set(value As Double)
            m_dUf = value
         End Set
      End Property

      Public Property dGewicht As Double
         Get
            Return m_dGewicht
         End Get

         Set(value As Double)
            m_dGewicht = value
         End Set
      End Property

      Public Property dPreis As Double
         Get
            Return m_dPreis
         End Get

         Set(value As Double)
            m_dPreis = value
         End Set
      End Property

      ''' <exception cref="System.ArgumentNullException">value</exception>
      ''' <exception cref="System.ArgumentOutOfRangeException">value</exception>
      Public Property eLfm As Single()
         Get
            ' The internal array is returned by reference. Writing an element, as in eLfm(3) =
            ' 1.5F, changes this object directly and skips the setter's checks.
            Return m_eLfm
         End Get
         Set(value As Single())
            ' Validation runs before anything is copied, so a rejected value leaves the current
            ' contents untouched. Assigning a 17-element array throws ArgumentOutOfRangeException.
            ' An 18-element array has all 18 values copied in, and the caller can later change its
            ' own array without affecting this object.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_eLfm.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_eLfm, value.Length)
         End Set
      End Property

      Public Property eLfmPL As Single
         Get
            Return m_eLfmPL
         End Get

         Set(value As Single)
            m_eLfmPL = value
         End Set
      End Property

      ''' <exception cref="System.ArgumentNullException">value</exception>
      ''' <exception cref="System.ArgumentOutOfRangeException">value</exception>
      Public Property eCbm As Single()
         Get
            Return m_eCbm
         End Get
         Set(value As Single())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_eCbm.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_eCbm, value.Length)
         End Set
      End Property

      Public Property eCbmKantel As Single
         Get
            Return m_eCbmKantel
         End Get

         Set(value As Single)
            m_eCbmKantel = value
         End Set
      End Property

      ''' <exception cref="System.ArgumentNullException">value</exception>
      ''' <exception cref="System.ArgumentOutOfRangeException">value</exception>
      Public Property iRGB As Short()
         Get
            Return m_iRGB
         End Get
         Set(value As Short())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_iRGB.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_iRGB, value.Length)
         End Set
      End Property

      Public Property bRGBda As Boolean
         Get
            Return m_bRGBda
         End Get

         Set(value As Boolean)
            m_bRGBda = value
         End Set
      End Property

      Public Property iAptr As Short
         Get
            Return m_iAptr
         End Get

         Set(value As Short)
            m_iAptr = value
         End Set
      End Property

      Public Property iAanz As Short
         Get
            Return m_iAanz
         End Get

         Set(value As Short)
            m_iAanz = value
         End Set
      End Property

      Public Property iTptr As Short
         Get
            Return m_iTptr
         End Get

         Set(value As Short)
            m_iTptr = value
         End Set
      End Property

      Public Property iTanz As Short
         Get
            Return m_iTanz
         End Get

         Set(value As Short)
            m_iTanz = value
         End Set
      End Property

      ''' <exception cref="System.ArgumentNullException">value</exception>
      Public Property sKbez As String
         Get
            Return m_sKbez
         End Get
         Set(value As String)
            ' Only Nothing is rejected. An empty string is a valid short name and is the initial
            ' value.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sKbez = value
         End Set
      End Property

      ''' <exception cref="System.ArgumentNullException">value</exception>
      Public Property sBez As String
         Get
            Return m_sBez
         End Get
         Set(value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sBez = value
         End Set
      End Property

      ''' <exception cref="System.ArgumentNullException">value</exception>
      Public Property sGrdHolzArt As String
         Get
            Return m_sGrdHolzArt
         End Get
         Set(value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sGrdHolzArt = value
         End Set
      End Property

      ''' <exception cref="System.ArgumentNullException">value</exception>
      Public Property sGrdHolzArtBez As String
         Get
            Return m_sGrdHolzArtBez
         End Get
         Set(value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sGrdHolzArtBez = value
         End Set
      End Property

      ''' <exception cref="System.ArgumentNullException">value</exception>
      ''' <exception cref="System.ArgumentOutOfRangeException">value</exception>
      Public Property sDruckText As String()
         Get
            Return m_sDruckText
         End Get
         Set(value As String())
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_sDruckText.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_sDruckText, value.Length)
         End Set
      End Property

      Public Function Clone() As TMPholzart Implements ISimpleCloneable(Of TMPholzart).Clone
         ' New runs the constructor, so ret already owns arrays of 18, 14, 3 and 2 elements for
         ' the copies below to fill.
         Dim ret As New TMPholzart
         ret.dUf = dUf
         ret.dGewicht = dGewicht
         ret.dPreis = dPreis
         ' The copy goes into ret's own array through its getter. The clone and the source
         ' therefore never share a Single array.
         Array.Copy(eLfm, ret.eLfm, eLfm.Length)
         ret.eLfmPL = eLfmPL
         Array.Copy(eCbm, ret.eCbm, eCbm.Length)
         ret.eCbmKantel = eCbmKantel
         Array.Copy(iRGB, ret.iRGB, iRGB.Length)
         ret.bRGBda = bRGBda
         ret.iAptr = iAptr
         ret.iAanz = iAanz
         ret.iTptr = iTptr
         ret.iTanz = iTanz
         ' Strings are immutable in .NET, so assigning the same reference still gives an
         ' independent value.
         ret.sKbez = sKbez
         ret.sBez = sBez
         ret.sGrdHolzArt = sGrdHolzArt
         ret.sGrdHolzArtBez = sGrdHolzArtBez
         ' The print texts are passed to Utility.Clone with ret's own two-slot array as the
         ' target, rather than through Array.Copy as the other arrays are.
         Utility.Clone(sDruckText, ret.sDruckText)
         Return ret
      End Function
   End Class
End Namespace
