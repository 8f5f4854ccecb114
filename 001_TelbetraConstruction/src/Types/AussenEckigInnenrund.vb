' Holds a fixed 3-by-3 Single array together with a width, a Short, two Byte values and a string,
' and produces copies of the whole set. The array object is allocated once per instance. Its
' setter copies elements into that array instead of replacing it, and the constructor initializes
' it with 0.0F through Initialize. The string starts empty and cannot be set to Nothing.
Namespace Types
Public NotInheritable Class AussenEckigInnenRund
   Implements ISimpleCloneable(Of AussenEckigInnenRund)

   ''' <summary>
   ''' Upper bounds 2 and 2 give indices 0 to 2 in both dimensions, nine elements in all.
   ''' </summary>
   Private m_eSegmHobelY(2, 2) As Single
   Public Property eSegmHobelY() As Single(,)
      Get
         Return m_eSegmHobelY
      End Get
      Set(value As Single(,))
         If value Is Nothing Then
            Throw New ArgumentNullException("value")
         Else
            Dim tLen As Integer = m_eSegmHobelY.Length
            ' Only the total element count is compared, not the shape. A 1-by-9 array also has
            ' Length 9 and is accepted, and its elements are then laid into the 3-by-3 array in
            ' row-major order.
            If tLen <> value.Length Then
               Throw New ArgumentOutOfRangeException("value")
            Else
               Array.Copy(value, m_eSegmHobelY, tLen)
            End If
         End If
      End Set
   End Property

   Private m_eBreiteBogen As Single
   Public Property eBreiteBogen() As Single
      Get
         Return m_eBreiteBogen
      End Get
      Set(value As Single)
         m_eBreiteBogen = value
      End Set
   End Property

   Private m_iBogPtrEckigRund As Short
   Public Property iBogPtrEckigRund() As Short
      Get
         Return m_iBogPtrEckigRund
      End Get
      Set(value As Short)
         m_iBogPtrEckigRund = value
      End Set
   End Property

   Private m_yWoEckigRund As Byte
   Public Property yWoEckigRund() As Byte
      Get
         Return m_yWoEckigRund
      End Get
      Set(value As Byte)
         m_yWoEckigRund = value
      End Set
   End Property

   Private m_yModusEckigRund As Byte
   Public Property yModusEckigRund() As Byte
      Get
         Return m_yModusEckigRund
      End Get
      Set(value As Byte)
         m_yModusEckigRund = value
      End Set
   End Property

   ''' <summary>
   ''' Starts empty, and the setter rejects Nothing, so readers never see Nothing here.
   ''' </summary>
   Private m_sStichEckigRund As String = String.Empty
   Public Property sStichEckigRund() As String
      Get
         Return m_sStichEckigRund
      End Get
      Set(value As String)
         If value Is Nothing Then Throw New ArgumentNullException("value")
         m_sStichEckigRund = value
      End Set
   End Property


   Public Sub New()
      Initialize(Me.eSegmHobelY, 0.0F)
   End Sub


   Public Function Clone() As AussenEckigInnenRund Implements ISimpleCloneable(Of AussenEckigInnenRund).Clone
      Dim tResult As New AussenEckigInnenRund
      ' Copies straight into the new instance's private array, which is reachable because it is
      ' the same class. This gives the same result as the length-checked setter.
      Array.Copy(m_eSegmHobelY, tResult.m_eSegmHobelY, m_eSegmHobelY.Length)
      tResult.eBreiteBogen = eBreiteBogen
      tResult.iBogPtrEckigRund = iBogPtrEckigRund
      tResult.yWoEckigRund = yWoEckigRund
      tResult.yModusEckigRund = yModusEckigRund
      tResult.sStichEckigRund = sStichEckigRund
      Return tResult
   End Function

End Class
End Namespace
