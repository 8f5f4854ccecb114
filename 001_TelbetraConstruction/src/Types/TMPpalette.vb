' Holds one palette record: a 13-element Single value array, a pointer and count Short pair, an
' RGB triple with a separate flag, and three strings that must not be null. The arrays are created
' with the object and never replaced. Their getters expose them by reference, and their setters
' copy values in after checking for null and length. Clone fills a new instance value by value, so
' the two objects never share an array.
Option Explicit On
Option Infer On
Option Strict On

Imports Telbetra.Framework.Util
Namespace Types

   ''' <summary>
   ''' PALK
   ''' </summary>
   Public NotInheritable Class TMPpalette
      Implements ISimpleCloneable(Of TMPpalette)

      ''' <summary>
      ''' New Single(12) holds 13 values, indices 0 to 12, and the eWert setter rejects any other
      ''' length.
      ''' </summary>
      Private m_eWert As Single() = New Single(12) {}

      Private m_iAptr As Short
      Private m_iAanz As Short

      ''' <summary>
      ''' Three RGB components, indices 0 to 2. Their use is not gated on bRGBda anywhere in this
      ''' class.
      ''' </summary>
      Private m_iRGB As Short() = New Short(2) {}
      Private m_bRGBda As Boolean

      Private m_sKbez As String = String.Empty
      Private m_sBez As String = String.Empty
      Private m_sRalNr As String = String.Empty

      Public Sub New()
         ' The constructor reaches the arrays through their getters, so Utility.Initialize works
         ' on the instances this object keeps.
         Utility.Initialize(eWert, 0.0F)
         Utility.Initialize(iRGB, CShort(0))
      End Sub

      ''' <exception cref="System.ArgumentNullException">value</exception>
      ''' <exception cref="System.ArgumentOutOfRangeException">value</exception>
      Public Property eWert As Single()
         Get
            ' Callers get the live array. A write such as eWert(0) = 2.0F changes this palette
            ' without passing the setter's checks.
            Return m_eWert
         End Get
         Set(value As Single())
            ' Both checks run before Array.Copy. A 12-element array throws
            ' ArgumentOutOfRangeException and leaves all 13 stored values as they were.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_eWert.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_eWert, value.Length)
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


      ''' <exception cref="System.ArgumentNullException">value</exception>
      Public Property sKbez As String
         Get
            Return m_sKbez
         End Get
         Set(value As String)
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
      Public Property sRalNr As String
         Get
            Return m_sRalNr
         End Get
         Set(value As String)
            ' Nothing is rejected here as with the other strings, and an empty string is accepted
            ' as the RAL number.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sRalNr = value
         End Set
      End Property

      Public Function Clone() As TMPpalette Implements ISimpleCloneable(Of TMPpalette).Clone
         Dim ret As New TMPpalette
         ' The copy goes into the array ret created in its own initializer, so later element
         ' writes on either palette do not affect the other.
         Array.Copy(eWert, ret.eWert, eWert.Length)
         ret.iAptr = iAptr
         ret.iAanz = iAanz
         Array.Copy(iRGB, ret.iRGB, iRGB.Length)
         ret.bRGBda = bRGBda
         ret.sKbez = sKbez
         ret.sBez = sBez
         ret.sRalNr = sRalNr

         Return ret
      End Function
   End Class
End Namespace
