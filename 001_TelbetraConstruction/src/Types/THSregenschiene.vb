  ' Holds a flat record of text, numeric and character fields and converts it to and from a byte
  ' array through ArchiveStream and the Utility helpers. Serialize asks SizeOf for the total
  ' length, then writes each field in declaration order. Deserialize and the byte-array
  ' constructor read the fields back in that same order with no markers between them. The order
  ' shared by SizeOf, Serialize and Deserialize is therefore the format itself. Clone copies field
  ' by field, producing new FixedString instances through the setters.
  Imports Telbetra.Construction.Text
  Imports Telbetra.Framework.IO

  Namespace Types
     Public NotInheritable Class THSregenschiene
        Implements ISimpleCloneable(Of THSregenschiene), ITransformable
        Private m_kz As Char
        ''' <summary>
        ''' Width 11. Like the other FixedString fields, it keeps its width because the setter
        ''' rebuilds values using this field's Length.
        ''' </summary>
        Private m_kurzbez As New FixedString(11)
        Private m_bez As New FixedString(30)
        Private m_breite As Single
        Private m_elprf As Single
        Private m_abzug As New FixedString(5)
        Private m_artnr As New FixedString(20)
        Private m_Verschnitt As Single
        Private m_Preis As Single
        Private m_endkappe As New FixedString(20)
        Private m_preiskappe As Single
        ''' <summary>
        ''' Only returned by Version. Deserialize does not check it, so any byte array is read with
        ''' this layout.
        ''' </summary>
        Private Const s_Version As Integer = 1

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Field initializers run before this body, so the FixedString fields already exist at
        ''' their widths when Deserialize reads into them.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
          Deserialize(transformation)
        End Sub

        Public Property kz As Char
           Get
              Return Me.m_kz
           End Get
           Set(ByVal value As Char)
              Me.m_kz = value
           End Set
        End Property

        Public Property kurzbez As FixedString
           Get
              Return Me.m_kurzbez
           End Get
           Set(ByVal value As FixedString)
              If value Is Nothing Then
                 Throw New ArgumentNullException("value")
              End If

              ' Takes the length from the current field, so kurzbez stays 11 wide whatever width
              ' the caller's FixedString has.
              Me.m_kurzbez = New FixedString(Me.m_kurzbez.Length, value)
           End Set
        End Property

        Public Property bez As FixedString
           Get
              Return Me.m_bez
           End Get
           Set(ByVal value As FixedString)
              If value Is Nothing Then
                 Throw New ArgumentNullException("value")
              End If ' If value Is Nothing Then

              Me.m_bez = New FixedString(Me.m_bez.Length, value)
           End Set
        End Property ' bez

        Public Property breite As Single
           Get
              Return Me.m_breite
           End Get
           Set(ByVal value As Single)
              Me.m_breite = value
           End Set
        End Property ' breite

        Public Property elprf As Single
           Get
              Return Me.m_elprf
           End Get
           Set(ByVal value As Single)
              Me.m_elprf = value
           End Set
        End Property ' elprf

        Public Property abzug As FixedString
           Get
              Return Me.m_abzug
           End Get
           Set(ByVal value As FixedString)
              If value Is Nothing Then
                 Throw New ArgumentNullException("value")
              End If ' If value Is Nothing Then

              Me.m_abzug = New FixedString(Me.m_abzug.Length, value)
           End Set
        End Property ' abzug

        Public Property artnr As FixedString
           Get
              Return Me.m_artnr
           End Get
           Set(ByVal value As FixedString)
              If value Is Nothing Then
                 Throw New ArgumentNullException("value")
              End If ' If value Is Nothing Then

              Me.m_artnr = New FixedString(Me.m_artnr.Length, value)
           End Set
        End Property ' artnr

        Public Property Verschnitt As Single
           Get
              Return Me.m_Verschnitt
           End Get
           Set(ByVal value As Single)
              Me.m_Verschnitt = value
           End Set
        End Property ' Verschnitt

        Public Property Preis As Single
           Get
              Return Me.m_Preis
           End Get
           Set(ByVal value As Single)
              Me.m_Preis = value
           End Set
        End Property ' Preis

        Public Property endkappe As FixedString
           Get
              Return Me.m_endkappe
           End Get
           Set(ByVal value As FixedString)
              If value Is Nothing Then
                 Throw New ArgumentNullException("value")
              End If ' If value Is Nothing Then

              Me.m_endkappe = New FixedString(Me.m_endkappe.Length, value)
           End Set
        End Property ' endkappe

        Public Property preiskappe As Single
           Get
              Return Me.m_preiskappe
           End Get
           Set(ByVal value As Single)
              Me.m_preiskappe = value
           End Set
        End Property ' preiskappe

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
           Get
              Return s_Version
           End Get
        End Property

        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
          ' The stream reads the given bytes in sequence, and each Utility.Deserialize call
          ' continues where the previous one stopped.
          Dim s As New ArchiveStream(transformation)
          Try
            ' This order must match Serialize exactly. Swapping two lines here, or adding a field
            ' at a different position than in Serialize, makes every later field read from the
            ' wrong bytes.
            Utility.Deserialize(s, Me.kz)
            Utility.Deserialize(s, Me.kurzbez)
            Utility.Deserialize(s, Me.bez)
            Utility.Deserialize(s, Me.breite)
            Utility.Deserialize(s, Me.elprf)
            Utility.Deserialize(s, Me.abzug)
            Utility.Deserialize(s, Me.artnr)
            Utility.Deserialize(s, Me.Verschnitt)
            Utility.Deserialize(s, Me.Preis)
            Utility.Deserialize(s, Me.endkappe)
            Utility.Deserialize(s, Me.preiskappe)

          Finally
            ' Flush and Close run even when a read throws. Fields assigned by earlier reads then
            ' keep their new values, while the rest keep their old ones.
            s.Flush()
            s.Close()
          End Try 'Try
        End Sub

        Public Function Clone() As THSregenschiene Implements ISimpleCloneable(Of THSregenschiene).Clone
           ' The new instance starts with default field values and each field is then overwritten.
           ' A field added to the class must also be added here, or the clone keeps the default.
           Dim clonedVersion As New THSregenschiene
           clonedVersion.kz = Me.kz
           clonedVersion.kurzbez = Me.kurzbez.Clone
           clonedVersion.bez = Me.bez.Clone
           clonedVersion.breite = Me.breite
           clonedVersion.elprf = Me.elprf
           clonedVersion.abzug = Me.abzug.Clone
           clonedVersion.artnr = Me.artnr.Clone
           clonedVersion.Verschnitt = Me.Verschnitt
           clonedVersion.Preis = Me.Preis
           clonedVersion.endkappe = Me.endkappe.Clone
           clonedVersion.preiskappe = Me.preiskappe
           Clone = clonedVersion
        End Function ' Clone

        ''' <summary>
        ''' Adds the per-field sizes from Utility.SizeOf for the same eleven fields that Serialize
        ''' writes. It must stay in step with Serialize, because its total is what Serialize passes
        ''' to ArchiveStream.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            SizeOf = 0
            SizeOf += Utility.SizeOf(Me.kz)
            SizeOf += Utility.SizeOf(Me.kurzbez)
            SizeOf += Utility.SizeOf(Me.bez)
            SizeOf += Utility.SizeOf(Me.breite)
            SizeOf += Utility.SizeOf(Me.elprf)
            SizeOf += Utility.SizeOf(Me.abzug)
            SizeOf += Utility.SizeOf(Me.artnr)
            SizeOf += Utility.SizeOf(Me.Verschnitt)
            SizeOf += Utility.SizeOf(Me.Preis)
            SizeOf += Utility.SizeOf(Me.endkappe)
            SizeOf += Utility.SizeOf(Me.preiskappe)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
          Dim s As New ArchiveStream(SizeOf)
          ' Stays Nothing until ToArray succeeds. If a write throws, the exception leaves the
          ' method after the Finally block, so the Return is never reached with Nothing.
          Dim transformation() As Byte = Nothing
          Try
            s.WriteBytes(Utility.Serialize(Me.kz))
            s.WriteBytes(Utility.Serialize(Me.kurzbez))
            s.WriteBytes(Utility.Serialize(Me.bez))
            s.WriteBytes(Utility.Serialize(Me.breite))
            s.WriteBytes(Utility.Serialize(Me.elprf))
            s.WriteBytes(Utility.Serialize(Me.abzug))
            s.WriteBytes(Utility.Serialize(Me.artnr))
            s.WriteBytes(Utility.Serialize(Me.Verschnitt))
            s.WriteBytes(Utility.Serialize(Me.Preis))
            s.WriteBytes(Utility.Serialize(Me.endkappe))
            s.WriteBytes(Utility.Serialize(Me.preiskappe))

            ' Taken inside the Try, before Flush and Close, so the bytes are read while the stream
            ' is still open.
            transformation = s.ToArray

          Finally
            s.Flush()
            s.Close()
          End Try 'Try

          Return transformation
        End Function
    End Class
  End Namespace
