' Holds one dimensioning-line record and converts it to and from a byte array using ArchiveStream
' and the Utility helpers. The first ten fields form two matching groups, koord, typ, merkmal, ken
' and nr with suffix 1 and then 2, followed by teilung, eax, eay, eingabe, sperre and wert.
' Deserialize, SizeOf and Serialize each visit all sixteen fields in that same order, which fixes
' the byte layout. Clone calls Clone on each multi-byte field and copies each Byte value. Adding,
' removing or reordering a field means changing all four methods in step.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.DataTypes
Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Defines a line in a dimensioning.
    ''' </summary>
    Public NotInheritable Class UMprsutlg
        Implements ISimpleCloneable(Of UMprsutlg), ITransformable

        ''' <summary>
        ''' Field initializers create every multi-byte field, and the Byte fields start at 0, so a
        ''' new record is complete before any constructor body runs.
        ''' </summary>
        Private m_koord1 As New Byte2
        Private m_typ1 As Byte
        Private m_merkmal1 As Byte
        Private m_ken1 As Byte
        Private m_nr1 As New Byte2
        Private m_koord2 As New Byte2
        Private m_typ2 As Byte
        Private m_merkmal2 As Byte
        Private m_ken2 As Byte
        Private m_nr2 As New Byte2
        Private m_teilung As Byte
        Private m_eax As New Byte2
        Private m_eay As New Byte2
        Private m_eingabe As New Byte6
        Private m_sperre As Byte
        Private m_wert As New Byte4

        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Needs no body: there are no array fields to fill, and the field initializers already set
        ''' everything.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Field initializers have already run at this point, so Deserialize reads into fully
        ''' created fields without calling the parameterless constructor.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            Deserialize(transformation)
        End Sub

        Public Property koord1() As Byte2
            Get
                Return m_koord1
            End Get
            Set(ByVal value As Byte2)
                ' Setters of the multi-byte fields reject Nothing so Clone, SizeOf and Serialize
                ' can use every field without checks.
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_koord1 = value
            End Set
        End Property

        ''' <summary>
        ''' Byte properties are value types and take any value from 0 to 255 without validation.
        ''' </summary>
        Public Property typ1() As Byte
            Get
                Return m_typ1
            End Get
            Set(ByVal value As Byte)
                m_typ1 = value
            End Set
        End Property

        Public Property merkmal1() As Byte
            Get
                Return m_merkmal1
            End Get
            Set(ByVal value As Byte)
                m_merkmal1 = value
            End Set
        End Property

        Public Property ken1() As Byte
            Get
                Return m_ken1
            End Get
            Set(ByVal value As Byte)
                m_ken1 = value
            End Set
        End Property

        Public Property nr1() As Byte2
            Get
                Return m_nr1
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_nr1 = value
            End Set
        End Property

        ''' <summary>
        ''' koord2 starts the second endpoint group, which mirrors koord1 through nr1 field for
        ''' field.
        ''' </summary>
        Public Property koord2() As Byte2
            Get
                Return m_koord2
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_koord2 = value
            End Set
        End Property

        Public Property typ2() As Byte
            Get
                Return m_typ2
            End Get
            Set(ByVal value As Byte)
                m_typ2 = value
            End Set
        End Property

        Public Property merkmal2() As Byte
            Get
                Return m_merkmal2
            End Get
            Set(ByVal value As Byte)
                m_merkmal2 = value
            End Set
        End Property

        Public Property ken2() As Byte
            Get
                Return m_ken2
            End Get
            Set(ByVal value As Byte)
                m_ken2 = value
            End Set
        End Property

        Public Property nr2() As Byte2
            Get
                Return m_nr2
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_nr2 = value
            End Set
        End Property

        ''' <summary>
        ''' teilung follows both endpoint groups and is the first field written after nr2.
        ''' </summary>
        Public Property teilung() As Byte
            Get
                Return m_teilung
            End Get
            Set(ByVal value As Byte)
                m_teilung = value
            End Set
        End Property

        Public Property eax() As Byte2
            Get
                Return m_eax
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_eax = value
            End Set
        End Property

        Public Property eay() As Byte2
            Get
                Return m_eay
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_eay = value
            End Set
        End Property

        Public Property eingabe() As Byte6
            Get
                Return m_eingabe
            End Get
            Set(ByVal value As Byte6)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_eingabe = value
            End Set
        End Property

        Public Property sperre() As Byte
            Get
                Return m_sperre
            End Get
            Set(ByVal value As Byte)
                m_sperre = value
            End Set
        End Property

        ''' <summary>
        ''' wert is the last field in the layout, so Deserialize reads it after every other field.
        ''' </summary>
        Public Property wert() As Byte4
            Get
                Return m_wert
            End Get
            Set(ByVal value As Byte4)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_wert = value
            End Set
        End Property

        ''' <summary>
        ''' Gets the Version of the current type implementation.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                ' The version is fixed and does not depend on the record's contents.
                Return s_Version
            End Get
        End Property

#Region "Serializable implementation"

        ''' <summary>
        ''' Reads the sixteen fields in the order Serialize writes them, with the two endpoint
        ''' groups first, so a shorter or differently ordered input misplaces every later field.
        ''' </summary>
        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            Dim data As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(data, koord1)
                Utility.Deserialize(data, typ1)
                Utility.Deserialize(data, merkmal1)
                Utility.Deserialize(data, ken1)
                Utility.Deserialize(data, nr1)
                Utility.Deserialize(data, koord2)
                Utility.Deserialize(data, typ2)
                Utility.Deserialize(data, merkmal2)
                Utility.Deserialize(data, ken2)
                Utility.Deserialize(data, nr2)
                Utility.Deserialize(data, teilung)
                Utility.Deserialize(data, eax)
                Utility.Deserialize(data, eay)
                Utility.Deserialize(data, eingabe)
                Utility.Deserialize(data, sperre)
                Utility.Deserialize(data, wert)
            Finally
                ' Finally closes the stream even when a read throws; the exception still
                ' propagates to the caller.
                data.Flush()
                data.Close()
            End Try
        End Sub

        Public Function Clone() As UMprsutlg Implements ISimpleCloneable(Of UMprsutlg).Clone
            ' The object initializer assigns through the public setters, so the null checks apply
            ' to the copy too; Byte values are copied directly, and each multi-byte field is
            ' cloned rather than shared by reference with this record.
            Return New UMprsutlg() With {.koord1 = Me.koord1.Clone(), .typ1 = Me.typ1, .merkmal1 = Me.merkmal1, .ken1 = Me.ken1, .nr1 = Me.nr1.Clone(), .koord2 = Me.koord2.Clone(), .typ2 = Me.typ2, .merkmal2 = Me.merkmal2, .ken2 = Me.ken2, .nr2 = Me.nr2.Clone(), .teilung = Me.teilung, .eax = Me.eax.Clone(), .eay = Me.eay.Clone(), .eingabe = Me.eingabe.Clone(), .sperre = Me.sperre, .wert = Me.wert.Clone()}
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer

            ' Starting from zero, the total is the byte count Serialize is expected to produce.
            size = 0
            ' Adds each field's Utility.SizeOf in the same order as Serialize; the result is
            ' passed to ArchiveStream when serializing.
            size += Utility.SizeOf(Me.koord1)
            size += Utility.SizeOf(Me.typ1)
            size += Utility.SizeOf(Me.merkmal1)
            size += Utility.SizeOf(Me.ken1)
            size += Utility.SizeOf(Me.nr1)
            size += Utility.SizeOf(Me.koord2)
            size += Utility.SizeOf(Me.typ2)
            size += Utility.SizeOf(Me.merkmal2)
            size += Utility.SizeOf(Me.ken2)
            size += Utility.SizeOf(Me.nr2)
            size += Utility.SizeOf(Me.teilung)
            size += Utility.SizeOf(Me.eax)
            size += Utility.SizeOf(Me.eay)
            size += Utility.SizeOf(Me.eingabe)
            size += Utility.SizeOf(Me.sperre)
            size += Utility.SizeOf(Me.wert)

            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created with the size from SizeOf, so both must cover the same sixteen
            ' fields.
            Dim stream As New ArchiveStream(SizeOf())
            Dim data As Byte() = Nothing

            Try
                ' Each field is converted by Utility.Serialize and appended in layout order; the
                ' order must match Deserialize exactly.
                stream.WriteBytes(Utility.Serialize(Me.koord1))
                stream.WriteBytes(Utility.Serialize(Me.typ1))
                stream.WriteBytes(Utility.Serialize(Me.merkmal1))
                stream.WriteBytes(Utility.Serialize(Me.ken1))
                stream.WriteBytes(Utility.Serialize(Me.nr1))
                stream.WriteBytes(Utility.Serialize(Me.koord2))
                stream.WriteBytes(Utility.Serialize(Me.typ2))
                stream.WriteBytes(Utility.Serialize(Me.merkmal2))
                stream.WriteBytes(Utility.Serialize(Me.ken2))
                stream.WriteBytes(Utility.Serialize(Me.nr2))
                stream.WriteBytes(Utility.Serialize(Me.teilung))
                stream.WriteBytes(Utility.Serialize(Me.eax))
                stream.WriteBytes(Utility.Serialize(Me.eay))
                stream.WriteBytes(Utility.Serialize(Me.eingabe))
                stream.WriteBytes(Utility.Serialize(Me.sperre))
                stream.WriteBytes(Utility.Serialize(Me.wert))

                ' ToArray is called inside Try so the bytes are captured before Finally closes the
                ' stream.
                data = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try

            ' data holds the stream's bytes when the Try block completes; if a write throws, the
            ' exception leaves before this Return.
            Return data
        End Function

#End Region

    End Class

End Namespace
