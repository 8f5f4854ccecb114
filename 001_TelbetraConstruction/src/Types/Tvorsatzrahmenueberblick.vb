' Holds three Char and six Short values, and converts them to and from bytes. Serialize writes kz,
' ebene, rang, rnr, feldnr, sysptr, varnr, anz and fptr, in that order, into a stream constructed
' with the SizeOf count. Deserialize, which the byte-array constructor also uses, reads the same
' nine fields in the same order. SizeOf sums the same list. Clone copies all nine value fields, so
' the copy is independent of the source.
Imports Telbetra.Construction.IO
Imports Telbetra.Framework.IO

Namespace Types

    Public NotInheritable Class Tvorsatzrahmenueberblick : Implements ISimpleCloneable(Of Tvorsatzrahmenueberblick), ITransformable

#Region " m_kz As Char "

        ''' <summary>
        ''' The three Char fields come first in the stream, ahead of all the Short fields; moving
        ''' one of them changes the byte layout.
        ''' </summary>
        Private m_kz As Char

        Public Property kz() As Char
            Get
                Return m_kz
            End Get
            Set(ByVal value As Char)
                m_kz = value
            End Set
        End Property

#End Region

#Region " m_ebene As Char "

        Private m_ebene As Char

        Public Property ebene() As Char
            Get
                Return m_ebene
            End Get
            Set(ByVal value As Char)
                m_ebene = value
            End Set
        End Property

#End Region

#Region " m_rang As Char "

        Private m_rang As Char

        Public Property rang() As Char
            Get
                Return m_rang
            End Get
            Set(ByVal value As Char)
                m_rang = value
            End Set
        End Property

#End Region

#Region " m_rnr As Short "

        ''' <summary>
        ''' rnr is the first Short in the stream, so its bytes follow the three Char values.
        ''' </summary>
        Private m_rnr As Short

        Public Property rnr() As Short
            Get
                Return m_rnr
            End Get
            Set(ByVal value As Short)
                m_rnr = value
            End Set
        End Property

#End Region

#Region " m_feldnr As Short "

        Private m_feldnr As Short

        Public Property feldnr() As Short
            Get
                Return m_feldnr
            End Get
            Set(ByVal value As Short)
                m_feldnr = value
            End Set
        End Property

#End Region

#Region " m_sysptr As Short "

        Private m_sysptr As Short

        Public Property sysptr() As Short
            Get
                Return m_sysptr
            End Get
            Set(ByVal value As Short)
                m_sysptr = value
            End Set
        End Property

#End Region

#Region " m_varnr As Short "

        Private m_varnr As Short

        Public Property varnr() As Short
            Get
                Return m_varnr
            End Get
            Set(ByVal value As Short)
                m_varnr = value
            End Set
        End Property

#End Region

#Region " m_anz As Short "

        Private m_anz As Short

        Public Property anz() As Short
            Get
                Return m_anz
            End Get
            Set(ByVal value As Short)
                m_anz = value
            End Set
        End Property

#End Region

#Region " m_fptr As Short "

        ''' <summary>
        ''' fptr is last in Serialize, Deserialize, SizeOf and Clone alike.
        ''' </summary>
        Private m_fptr As Short

        Public Property fptr() As Short
            Get
                Return m_fptr
            End Get
            Set(ByVal value As Short)
                m_fptr = value
            End Set
        End Property

#End Region

#Region " Constructors "

        Public Sub New()
            ' Nothing to do here
        End Sub

        Public Sub New(ByVal transformation As Byte())
            MyBase.New()

            ' The array has to follow the nine-field order written by Serialize. Bytes from
            ' another type, such as TVorlegeband, would be read into the wrong fields.
            Deserialize(transformation)
        End Sub

#End Region

#Region " ITransformable Members "

        Const s_Version As Integer = 1

        ''' <summary>
        ''' Reports the constant 1 only. The version is not part of the bytes, so Deserialize reads
        ''' every array with this one layout.
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return Tvorsatzrahmenueberblick.s_Version
            End Get
        End Property

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize

            Dim stream As New ArchiveStream(transformation)
            Try

                ' Reads in write order: first the three Char values, then the six Short values.
                Utility.Deserialize(stream, kz)
                Utility.Deserialize(stream, ebene)
                Utility.Deserialize(stream, rang)
                Utility.Deserialize(stream, rnr)
                Utility.Deserialize(stream, feldnr)
                Utility.Deserialize(stream, sysptr)
                Utility.Deserialize(stream, varnr)
                Utility.Deserialize(stream, anz)
                Utility.Deserialize(stream, fptr)

            Finally

                ' This runs in Finally, so the stream is closed even when a read throws.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Clone() As Tvorsatzrahmenueberblick Implements ISimpleCloneable(Of Tvorsatzrahmenueberblick).Clone

            ' All nine fields are Char or Short, so this member-wise copy shares nothing with the
            ' source.
            Return New Tvorsatzrahmenueberblick With { _
                .kz = Me.kz, _
                .ebene = Me.ebene, _
                .rang = Me.rang, _
                .rnr = Me.rnr, _
                .feldnr = Me.feldnr, _
                .sysptr = Me.sysptr, _
                .varnr = Me.varnr, _
                .anz = Me.anz, _
                .fptr = Me.fptr _
            }
        End Function

        ''' <summary>
        ''' Sums the per-field sizes from Utility.SizeOf. It must cover every field that Serialize
        ''' writes, because Serialize creates its stream with this count.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' The leading and trailing zeros let each field term sit on its own line in the same
            ' "+" form.
            Return 0 _
                + Utility.SizeOf(kz) _
                + Utility.SizeOf(ebene) _
                + Utility.SizeOf(rang) _
                + Utility.SizeOf(rnr) _
                + Utility.SizeOf(feldnr) _
                + Utility.SizeOf(sysptr) _
                + Utility.SizeOf(varnr) _
                + Utility.SizeOf(anz) _
                + Utility.SizeOf(fptr) _
                + 0
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            With New ArchiveStream(SizeOf)
                Dim retv As Byte() = Nothing
                Try

                    ' Each field is turned into bytes by Utility.Serialize and appended; the order
                    ' here is the layout Deserialize expects.
                    .WriteBytes(Utility.Serialize(kz))
                    .WriteBytes(Utility.Serialize(ebene))
                    .WriteBytes(Utility.Serialize(rang))
                    .WriteBytes(Utility.Serialize(rnr))
                    .WriteBytes(Utility.Serialize(feldnr))
                    .WriteBytes(Utility.Serialize(sysptr))
                    .WriteBytes(Utility.Serialize(varnr))
                    .WriteBytes(Utility.Serialize(anz))
                    .WriteBytes(Utility.Serialize(fptr))

                    ' The bytes are taken inside the Try, before Finally closes the stream.
                    retv = .ToArray
                Finally

                    .Flush()
                    .Close()
                End Try

                ' A failed write never reaches this Return; the exception leaves the method after
                ' Finally has closed the stream.
                Return retv
            End With
        End Function

#End Region

    End Class
End Namespace
