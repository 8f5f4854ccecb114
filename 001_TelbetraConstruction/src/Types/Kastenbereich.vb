' Holds a record made of a Char code, a Short number, three three-element Single arrays and four
' Short values, using the same serialization and cloning pattern as the other record types here.
' SizeOf adds up the byte sizes of the nine fields, and Serialize allocates an ArchiveStream of
' that size and writes the fields in order. Deserialize reads them back in the identical order,
' whether it is called from the byte-array constructor or directly. Clone gives the copy its own
' arrays by copying elements into the ones the new instance creates.
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class Kastenbereich
        Implements ISimpleCloneable(Of Kastenbereich)
        Implements ITransformable

#Region "Variablen & Properties"

        Private m_sKz As Char
        Property sKz() As Char
            Get
                Return Me.m_sKz
            End Get
            Set(ByVal value As Char)
                Me.m_sKz = value
            End Set
        End Property

        Private m_iZwNr As Short
        Property iZwNr() As Short
            Get
                Return Me.m_iZwNr
            End Get
            Set(ByVal value As Short)
                Me.m_iZwNr = value
            End Set
        End Property

        ''' <summary>
        ''' Upper bound 2 gives three elements, and eFuehrX and eKastenX have the same size. Each
        ''' setter rejects arrays of any other length; for example, a two-element array throws
        ''' ArgumentOutOfRangeException.
        ''' </summary>
        Private m_eFensterX(2) As Single
        Property eFensterX() As Single()
            Get
                ' Hands out the internal array, so a caller's element changes take effect here
                ' without going through the setter.
                Return Me.m_eFensterX
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_eFensterX.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

                ' Fills the existing array instead of keeping the caller's reference, so later
                ' changes to the caller's array do not reach this object.
                Array.Copy(value, Me.m_eFensterX, value.Length)
            End Set
        End Property

        Private m_eFuehrX(2) As Single
        Property eFuehrX() As Single()
            Get
                Return Me.m_eFuehrX
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_eFuehrX.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(value, Me.m_eFuehrX, value.Length)
            End Set
        End Property

        Private m_eKastenX(2) As Single
        Property eKastenX() As Single()
            Get
                Return Me.m_eKastenX
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                If m_eKastenX.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

                Array.Copy(value, Me.m_eKastenX, value.Length)
            End Set
        End Property

        Private m_iRollberVon As Short
        Property iRollberVon() As Short
            Get
                Return Me.m_iRollberVon
            End Get
            Set(ByVal value As Short)
                Me.m_iRollberVon = value
            End Set
        End Property

        Private m_iRollberBis As Short
        Property iRollberBis() As Short
            Get
                Return Me.m_iRollberBis
            End Get
            Set(ByVal value As Short)
                Me.m_iRollberBis = value
            End Set
        End Property

        Private m_iVon As Short
        Property iVon() As Short
            Get
                Return Me.m_iVon
            End Get
            Set(ByVal value As Short)
                Me.m_iVon = value
            End Set
        End Property

        Private m_iBis As Short
        Property iBis() As Short
            Get
                Return Me.m_iBis
            End Get
            Set(ByVal value As Short)
                Me.m_iBis = value
            End Set
        End Property

#End Region

#Region "Konstruktoren"

        Public Sub New()
            ' The byte-array constructor does not make these calls; in that case the three arrays
            ' get their values from Deserialize.
            Utility.Initialize(eFensterX, 0.0F)
            Utility.Initialize(eFuehrX, 0.0F)
            Utility.Initialize(eKastenX, 0.0F)
        End Sub

        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

#End Region

#Region "ITransformable"

        Const s_Version As Integer = 1

        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' Fields are read in exactly the order Serialize writes them, so adding or moving a
            ' field means changing SizeOf, Serialize and Deserialize together.
            Dim archive As New ArchiveStream(transformation)
            Try
                ' Rückübersetzung in die Daten
                Utility.Deserialize(archive, sKz)
                Utility.Deserialize(archive, iZwNr)
                Utility.Deserialize(archive, eFensterX)
                Utility.Deserialize(archive, eFuehrX)
                Utility.Deserialize(archive, eKastenX)
                Utility.Deserialize(archive, iRollberVon)
                Utility.Deserialize(archive, iRollberBis)
                Utility.Deserialize(archive, iVon)
                Utility.Deserialize(archive, iBis)
            Finally
                ' Flush and Close run whether or not a read fails. With no Catch, a failed read
                ' still passes its exception on to the caller.
                archive.Flush()
                archive.Close()
            End Try
        End Sub

#End Region

#Region "ICloneable"

        Public Function Clone() As Kastenbereich Implements ISimpleCloneable(Of Kastenbereich).Clone
            Dim kbsec As New Kastenbereich
            kbsec.sKz = Me.sKz
            kbsec.iZwNr = Me.iZwNr

            ' Each array is copied into the clone's own array, so editing an element on one object
            ' leaves the other unchanged.
            Array.Copy(Me.eFensterX, kbsec.eFensterX, Me.eFensterX.Length)
            Array.Copy(Me.eFuehrX, kbsec.eFuehrX, Me.eFuehrX.Length)
            Array.Copy(Me.eKastenX, kbsec.eKastenX, Me.eKastenX.Length)

            kbsec.iRollberVon = Me.iRollberVon
            kbsec.iRollberBis = Me.iRollberBis
            kbsec.iVon = Me.iVon
            kbsec.iBis = Me.iBis

            Return kbsec
        End Function

#End Region

#Region "Transformation"

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer = 0
            ' The result sizes the ArchiveStream in Serialize, so it must count exactly the fields
            ' Serialize writes.
            size += Utility.SizeOf(Me.sKz)
            size += Utility.SizeOf(Me.iZwNr)
            size += Utility.SizeOf(Me.eFensterX)
            size += Utility.SizeOf(Me.eFuehrX)
            size += Utility.SizeOf(Me.eKastenX)
            size += Utility.SizeOf(Me.iRollberVon)
            size += Utility.SizeOf(Me.iRollberBis)
            size += Utility.SizeOf(Me.iVon)
            size += Utility.SizeOf(Me.iBis)
            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim archive As New ArchiveStream(Me.SizeOf())
            Dim array() As Byte = Nothing

            ' Datenübergabe in Archivstream
            Try
                archive.WriteBytes(Utility.Serialize(Me.sKz))
                archive.WriteBytes(Utility.Serialize(Me.iZwNr))
                archive.WriteBytes(Utility.Serialize(Me.eFensterX))
                archive.WriteBytes(Utility.Serialize(Me.eFuehrX))
                archive.WriteBytes(Utility.Serialize(Me.eKastenX))
                archive.WriteBytes(Utility.Serialize(Me.iRollberVon))
                archive.WriteBytes(Utility.Serialize(Me.iRollberBis))
                archive.WriteBytes(Utility.Serialize(Me.iVon))
                archive.WriteBytes(Utility.Serialize(Me.iBis))

                ' ToArray is taken inside the Try, before Close runs in Finally. If any write
                ' throws, the method exits with that exception, and the initial Nothing is never
                ' returned.
                array = archive.ToArray
            Finally
                archive.Flush()
                archive.Close()
            End Try

            Return array
        End Function

#End Region

    End Class
End Namespace
