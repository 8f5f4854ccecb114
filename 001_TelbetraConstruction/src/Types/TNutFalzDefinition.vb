' Describes one groove or rebate entry: two Byte codes, four Single measurements and a text that
' must not be null. The measurement array is created once and keeps four elements. Its getter
' exposes it by reference, and its setter copies values into it. Clone builds a fresh instance and
' copies each value, so the clone's array is separate from the source's.
Option Explicit On
Option Infer On
Option Strict On

Imports Telbetra.Framework.Util
Namespace Types

   ''' <summary>
   ''' NF
   ''' </summary>
   Public NotInheritable Class TNutFalzDefinition
      Implements ISimpleCloneable(Of TNutFalzDefinition)

      ''' <summary>
      ''' Both Byte codes are limited to 0 to 255 by their type and are otherwise unchecked.
      ''' </summary>
      Private m_yLage As Byte
      Private m_yArt As Byte

      ''' <summary>
      ''' New Single(3) holds four measurements, indices 0 to 3, and the eMass setter requires
      ''' exactly four.
      ''' </summary>
      Private m_eMass As Single() = New Single(3) {}
      Private m_sText As String = String.Empty

      Public Sub New()
         Utility.Initialize(eMass, 0.0F)
      End Sub

      Public Property yLage As Byte
         Get
            Return m_yLage
         End Get

         Set(value As Byte)
            m_yLage = value
         End Set
      End Property

      Public Property yArt As Byte
         Get
            Return m_yArt
         End Get

         Set(value As Byte)
            m_yArt = value
         End Set
      End Property

      ''' <exception cref="System.ArgumentNullException">value</exception>
      ''' <exception cref="System.ArgumentOutOfRangeException">value</exception>
      Public Property eMass As Single()
         Get
            Return m_eMass
         End Get
         Set(value As Single())
            ' Null or wrong-length input throws before copying, so the four stored values stay
            ' intact on failure.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            If m_eMass.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")
            Array.Copy(value, m_eMass, value.Length)
         End Set
      End Property

      ''' <exception cref="System.ArgumentNullException">value</exception>
      Public Property sText As String
         Get
            Return m_sText
         End Get
         Set(value As String)
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sText = value
         End Set
      End Property

      Public Function Clone() As TNutFalzDefinition Implements ISimpleCloneable(Of TNutFalzDefinition).Clone
         Dim ret As New TNutFalzDefinition
         With ret
            .yLage = yLage
            .yArt = yArt
            ' Inside the With block, .eMass is the new instance's array, while the plain eMass is
            ' this object's array, which serves as the source.
            Array.Copy(eMass, .eMass, eMass.Length)
            .sText = sText
         End With

         Return ret
      End Function
   End Class
End Namespace
