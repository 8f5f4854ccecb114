' Holds one seal record of three Short codes and two fixed-length strings, and converts it to and
' from a byte array through ITransformable. Serialize sizes an ArchiveStream with SizeOf and
' writes the five fields in a fixed order. Deserialize and the byte-array constructor read them
' back in that same order, so these three methods must change together.
#Region "Imports"

Imports Telbetra.Framework.IO
Imports Telbetra.Construction.Text

#End Region

Namespace Types
    Public NotInheritable Class lspDichtungEA
        Implements ISimpleCloneable(Of lspDichtungEA), ITransformable

        Private m_iAusfNr As Short
        Private m_iLage As Short
        Private m_iLieferForm As Short
        ''' <summary>
        ''' The lengths 11 here and 30 for m_sFarbe hold for the object's lifetime, because the
        ''' setters rebuild each assigned value at the field's current length.
        ''' </summary>
        Private m_sProfNr As New FixedString(11)
        Private m_sFarbe As New FixedString(30)

        Private Const s_Version As Integer = 1

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Field initializers run before this body, so both FixedString fields already exist at
        ''' lengths 11 and 30 when Deserialize reads into them.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Me.Deserialize(transformation)
        End Sub

        Public Property iAusfNr() As Short
            Get
                Return Me.m_iAusfNr
            End Get
            Set(ByVal value As Short)
                Me.m_iAusfNr = value
            End Set
        End Property

        Public Property iLage() As Short
            Get
                Return Me.m_iLage
            End Get
            Set(ByVal value As Short)
                Me.m_iLage = value
            End Set
        End Property

        Public Property iLieferForm() As Short
            Get
                Return Me.m_iLieferForm
            End Get
            Set(ByVal value As Short)
                Me.m_iLieferForm = value
            End Set
        End Property

        Public Property sProfNr() As FixedString
            Get
                Return Me.m_sProfNr
            End Get
            Set(ByVal value As FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' Keeps a new FixedString of the existing length rather than the caller's object.
                Me.m_sProfNr = New FixedString(Me.m_sProfNr.Length, value)
            End Set
        End Property

        Public Property sFarbe() As FixedString
            Get
                Return Me.m_sFarbe
            End Get
            Set(ByVal value As FixedString)
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                Me.m_sFarbe = New FixedString(Me.m_sFarbe.Length, value)
            End Set
        End Property

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)

            ' Reads the three Shorts, then sProfNr, then sFarbe, matching Serialize; the Finally
            ' closes the stream even when a read throws.
            Try
                Utility.Deserialize(stream, Me.iAusfNr)
                Utility.Deserialize(stream, Me.iLage)
                Utility.Deserialize(stream, Me.iLieferForm)
                Utility.Deserialize(stream, Me.sProfNr)
                Utility.Deserialize(stream, Me.sFarbe)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Clone() As lspDichtungEA Implements ISimpleCloneable(Of lspDichtungEA).Clone
            ' Assigns through the setters, so the cloned strings are copied again into
            ' FixedStrings of the same lengths.
            Return New lspDichtungEA() With { _
                .iAusfNr = Me.m_iAusfNr, _
                .iLage = Me.m_iLage, _
                .iLieferForm = Me.m_iLieferForm, _
                .sProfNr = Me.m_sProfNr.Clone, _
                .sFarbe = Me.m_sFarbe.Clone}
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Sums the size of each field in write order; Serialize uses the total as the stream's
            ' initial size, so a new field must be added here as well.
            Return New Integer() _
            { _
                Utility.SizeOf(Me.m_iAusfNr), _
                Utility.SizeOf(Me.m_iLage), _
                Utility.SizeOf(Me.m_iLieferForm), _
                Utility.SizeOf(Me.sProfNr), _
                Utility.SizeOf(Me.sFarbe)}.Sum()
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New ArchiveStream(Me.SizeOf())
            ' If a write throws, the Finally still closes the stream and the exception leaves
            ' before Return.
            Dim rtnValue() As Byte = Nothing

            Try
                stream.WriteBytes(Utility.Serialize(Me.iAusfNr))
                stream.WriteBytes(Utility.Serialize(Me.iLage))
                stream.WriteBytes(Utility.Serialize(Me.iLieferForm))
                stream.WriteBytes(Utility.Serialize(Me.sProfNr))
                stream.WriteBytes(Utility.Serialize(Me.sFarbe))

                rtnValue = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try

            Return rtnValue
        End Function
    End Class
End Namespace
