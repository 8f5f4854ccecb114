' Holds one fixed-layout pricing-group record of six fields and converts it to and from a byte
' array through ArchiveStream and the Utility helpers. Deserialize, Serialize and SizeOf each walk
' the same fields in the same order: sKenn, iLaufNr, sKurzBez, sBez, dPreis, then the 260-element
' sFrei block. Because of that shared order, a byte array produced by Serialize reads back into an
' equal record. Clone builds a separate instance whose multi-byte fields and reserved block are
' copied rather than shared. Any change to the field order or sizes must be made in all three
' methods together.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Framework.DataTypes
Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Represents the data of a pricing group.
    ''' </summary>
    Public NotInheritable Class UMpreisgruppe
        Implements ISimpleCloneable(Of UMpreisgruppe), ITransformable

        ''' <summary>
        ''' Each field is created by its initializer, so a fresh instance has no Nothing fields
        ''' before New() or Deserialize runs.
        ''' </summary>
        Private m_sKenn As New Byte1
        Private m_iLaufNr As New Byte2
        Private m_sKurzBez As New Byte6
        Private m_sBez As New Byte30
        Private m_dPreis As New Byte8
        ''' <summary>
        ''' Upper bound 259 gives 260 elements, indices 0 to 259; since the sFrei setter copies into
        ''' this array instead of replacing it, the length never changes.
        ''' </summary>
        Private m_sFrei As Byte1() = New Byte1(259) {}

        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Initializes a new instance of the <see cref="UMpreisgruppe"/> class.
        ''' </summary>
        Public Sub New()
            Utility.Initialize(sFrei)
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="UMpreisgruppe"/> class.
        ''' </summary>
        ''' <param name="transformation">The transformation.</param>
        Public Sub New(ByVal transformation As Byte())
            ' New() fills the 260 slots allocated by the field initializer before Deserialize
            ' reads into them.
            Me.New()
            Deserialize(transformation)
        End Sub

        ''' <summary>
        '''   Gets or sets the 'Kennzeichen' character.
        ''' </summary>
        Public Property sKenn() As Byte1
            Get
                Return m_sKenn
            End Get
            Set(ByVal value As Byte1)
                m_sKenn = value
            End Set
        End Property

        ''' <summary>
        '''   Gets or sets the 'Laufende Nummer'.
        ''' </summary>
        ''' <exception cref="ArgumentNullException">If value is null.</exception>
        Public Property iLaufNr() As Byte2
            Get
                Return m_iLaufNr
            End Get
            Set(ByVal value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_iLaufNr = value
            End Set
        End Property

        ''' <summary>
        '''   Gets or sets the 'Kurzbezeichnung'.
        ''' </summary>
        ''' <exception cref="ArgumentNullException">If value is null.</exception>
        Public Property sKurzBez() As Byte6
            Get
                Return m_sKurzBez
            End Get
            Set(ByVal value As Byte6)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sKurzBez = value
            End Set
        End Property

        ''' <summary>
        '''   Gets or sets the 'Bezeichnung'.
        ''' </summary>
        ''' <exception cref="ArgumentNullException">If value is null.</exception>
        Public Property sBez() As Byte30
            Get
                Return m_sBez
            End Get
            Set(ByVal value As Byte30)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sBez = value
            End Set
        End Property

        ''' <summary>
        ''' Rejecting Nothing keeps Clone, SizeOf and Serialize from meeting a missing price field.
        ''' </summary>
        Public Property dPreis() As Byte8
            Get
                Return m_dPreis
            End Get
            Set(ByVal value As Byte8)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_dPreis = value
            End Set
        End Property

        ''' <summary>
        ''' Gets or sets the reserved.
        ''' </summary>
        Public Property sFrei() As Byte1()
            Get
                ' Returns the internal array itself, so a caller that changes an element changes
                ' this record.
                Return m_sFrei
            End Get
            Set(ByVal value As Byte1())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' Only an array of exactly the current length, 260, is accepted; a 259-element
                ' array throws here before anything is copied.
                If m_sFrei.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_sFrei, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Gets the Version of the current type implementation.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

#Region "Serializable implementation"

        Public Sub Deserialize(transformation As Byte()) Implements ITransformable.Deserialize
            ' Reads the fields in the same sequence Serialize writes them, so input laid out in
            ' any other order misassigns every field after the first difference.
            Dim data As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(data, sKenn)
                Utility.Deserialize(data, iLaufNr)
                Utility.Deserialize(data, sKurzBez)
                Utility.Deserialize(data, sBez)
                Utility.Deserialize(data, dPreis)
                Utility.Deserialize(data, sFrei)
            Finally
                ' Runs whether or not a read throws, so the stream is closed before any exception
                ' reaches the caller.
                data.Flush()
                data.Close()
            End Try
        End Sub

        Public Function Clone() As UMpreisgruppe Implements ISimpleCloneable(Of UMpreisgruppe).Clone
            ' New() supplies a separate 260-element sFrei array, which Utility.Clone then fills
            ' from this one, so the copy gets its own array rather than a reference to this
            ' record's.
            Dim copy As New UMpreisgruppe()

            copy.sKenn = Me.sKenn
            copy.iLaufNr = Me.iLaufNr.Clone()
            copy.sKurzBez = Me.sKurzBez.Clone()
            copy.sBez = Me.sBez.Clone()
            copy.dPreis = Me.dPreis.Clone()
            Utility.Clone(Me.sFrei, copy.sFrei)
            Return copy
        End Function

        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer

            size = 0
            ' Sum of each field's Utility.SizeOf in serialization order; Serialize uses it to size
            ' the stream it writes into.
            size += Utility.SizeOf(sKenn)
            size += Utility.SizeOf(iLaufNr)
            size += Utility.SizeOf(sKurzBez)
            size += Utility.SizeOf(sBez)
            size += Utility.SizeOf(dPreis)
            size += Utility.SizeOf(sFrei)

            Return size
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New ArchiveStream(SizeOf())
            Dim data As Byte() = Nothing

            Try
                stream.WriteBytes(Utility.Serialize(sKenn))
                stream.WriteBytes(Utility.Serialize(iLaufNr))
                stream.WriteBytes(Utility.Serialize(sKurzBez))
                stream.WriteBytes(Utility.Serialize(sBez))
                stream.WriteBytes(Utility.Serialize(dPreis))
                stream.WriteBytes(Utility.Serialize(sFrei))

                ' The array is taken inside Try, before Finally closes the stream.
                data = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try

            Return data
        End Function

#End Region

    End Class

End Namespace
