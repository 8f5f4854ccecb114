' Holds one record of seven Short values and a short name that must not be null. The values are
' paired pointer and count Shorts plus a type code. The Shorts are stored as given, with no range
' or sign check, so negative values are accepted. Clone copies every field into a new instance, so
' the clone is fully independent because no field is a mutable reference.
Option Explicit On
Option Infer On
Option Strict On

Imports Telbetra.Framework.Util
Namespace Types

   ''' <summary>
   ''' PSP
   ''' </summary>
   Public NotInheritable Class TMPsprossentyp
      Implements ISimpleCloneable(Of TMPsprossentyp)

      ''' <summary>
      ''' Like the six Shorts that follow, this accepts any value from -32768 to 32767 without
      ''' checking.
      ''' </summary>
      Private m_iTyp As Short
      Private m_iPptr As Short
      Private m_iPanz As Short
      Private m_iAptr As Short
      Private m_iAanz As Short
      Private m_iTptr As Short
      Private m_iTanz As Short

      Private m_sKbez As String = String.Empty

      Public Property iTyp As Short
         Get
            Return m_iTyp
         End Get

         Set(value As Short)
            m_iTyp = value
         End Set
      End Property

      Public Property iPptr As Short
         Get
            Return m_iPptr
         End Get

         Set(value As Short)
            m_iPptr = value
         End Set
      End Property

      Public Property iPanz As Short
         Get
            Return m_iPanz
         End Get

         Set(value As Short)
            m_iPanz = value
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
            ' Setting Nothing throws ArgumentNullException, so sKbez always holds a string,
            ' starting as empty.
            If value Is Nothing Then Throw New ArgumentNullException("value")
            m_sKbez = value
         End Set
      End Property

      Public Function Clone() As TMPsprossentyp Implements ISimpleCloneable(Of TMPsprossentyp).Clone
         Dim ret As New TMPsprossentyp
         ' All eight fields are copied through ret's setters in declaration order. The copy
         ' depends on no other member of the class.
         With ret
            .iTyp = iTyp
            .iPptr = iPptr
            .iPanz = iPanz
            .iAptr = iAptr
            .iAanz = iAanz
            .iTptr = iTptr
            .iTanz = iTanz
            .sKbez = sKbez
         End With

         Return ret
      End Function
   End Class
End Namespace
