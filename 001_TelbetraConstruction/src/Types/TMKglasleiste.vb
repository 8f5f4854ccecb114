' Holds one record of Shorts, a Char, four fixed-length Single arrays, two Singles, a FixedString
' and an Integer, and turns it into a byte array and back through ArchiveStream and the Utility
' helpers. Serialize sizes its buffer with SizeOf and then writes the fields in a fixed sequence.
' Deserialize, which the byte-array constructor also runs, reads them back in that same sequence,
' so all three methods must list the fields in identical order. The array and string setters copy
' into storage the object owns, and Clone builds an independent copy the same way.
Option Strict On
Option Explicit On
Option Infer Off

Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Transformation


Namespace Types


    ''' <summary>
    ''' ITransformable gives the record a versioned byte form, and ISimpleCloneable gives it a typed
    ''' copy.
    ''' </summary>
    Public NotInheritable Class TMKglasleiste

        Implements ISimpleCloneable(Of TMKglasleiste)
        Implements ITransformable


        Private m_iSatzart As Short
        Private m_iLgtype As Short
        Private m_iNr As Short
        Private m_sTyp As Char
        ''' <summary>
        ''' New Single(3) {} makes four elements (upper bound 3), and eVsA below gets four as well.
        ''' The setters never replace these arrays, so every later assignment must keep a length of
        ''' four.
        ''' </summary>
        Private m_eXA As Single() = New Single(3) {}
        Private m_eVsA As Single() = New Single(3) {}
        ''' <summary>
        ''' Upper bound 2 gives eXI and eVsI three elements each.
        ''' </summary>
        Private m_eXI As Single() = New Single(2) {}
        Private m_eVsI As Single() = New Single(2) {}
        Private m_eBreite As Single
        Private m_eFertigDicke As Single
        ''' <summary>
        ''' Created with 11 passed to FixedString. The sProfNr setter reuses whatever length this
        ''' instance reports, so this initializer sets the width for the object's lifetime.
        ''' </summary>
        Private m_sProfNr As FixedString = New FixedString(11)
        Private m_lLSPnr As Integer


        Public Sub New()
            MyBase.New()

            ' Sets every element to 0.0F through the properties, which return the field arrays
            ' themselves.
            Utility.Initialize(eXA, 0.0F)
            Utility.Initialize(eVsA, 0.0F)
            Utility.Initialize(eXI, 0.0F)
            Utility.Initialize(eVsI, 0.0F)
        End Sub

        ''' <summary>
        ''' Builds the record straight from bytes made by Serialize. The field initializers have
        ''' already allocated the arrays, so Deserialize has storage of the right lengths to fill.
        ''' </summary>
        Public Sub New(ByVal transformation() As Byte)
            MyBase.New()

            Call Deserialize(transformation)
        End Sub


        Public Property iSatzart() As Short
            Get
                Return m_iSatzart
            End Get
            Set(ByVal value As Short)
                m_iSatzart = value
            End Set
        End Property

        Public Property iLgtype() As Short
            Get
                Return m_iLgtype
            End Get
            Set(ByVal value As Short)
                m_iLgtype = value
            End Set
        End Property

        Public Property iNr() As Short
            Get
                Return m_iNr
            End Get
            Set(ByVal value As Short)
                m_iNr = value
            End Set
        End Property

        Public Property sTyp() As Char
            Get
                Return m_sTyp
            End Get
            Set(ByVal value As Char)
                m_sTyp = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the live field array, so writing eXA(0) changes this object. The
        ''' setter instead copies element by element into the existing array. For example, assigning
        ''' a three-element array throws ArgumentOutOfRangeException because 4 &lt;&gt; 3, and
        ''' nothing is copied.
        ''' </summary>
        Public Property eXA() As Single()
            Get
                Return m_eXA
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eXA.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eXA, value.Length)
            End Set
        End Property

        Public Property eVsA() As Single()
            Get
                Return m_eVsA
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eVsA.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eVsA, value.Length)
            End Set
        End Property

        ''' <summary>
        ''' Same copy-in rule as eXA, but the length is three, so a four-element value is rejected.
        ''' </summary>
        Public Property eXI() As Single()
            Get
                Return m_eXI
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eXI.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eXI, value.Length)
            End Set
        End Property

        Public Property eVsI() As Single()
            Get
                Return m_eVsI
            End Get
            Set(ByVal value As Single())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                If m_eVsI.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_eVsI, value.Length)
            End Set
        End Property

        Public Property eBreite() As Single
            Get
                Return m_eBreite
            End Get
            Set(ByVal value As Single)
                m_eBreite = value
            End Set
        End Property

        Public Property eFertigDicke() As Single
            Get
                Return m_eFertigDicke
            End Get
            Set(ByVal value As Single)
                m_eFertigDicke = value
            End Set
        End Property

        Public Property sProfNr() As FixedString
            Get
                Return m_sProfNr
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The setter builds a new FixedString from value, passing the current field's
                ' length. The stored object is therefore never the caller's instance.
                m_sProfNr = New FixedString(m_sProfNr.Length, value)
            End Set
        End Property

        Public Property lLSPnr() As Integer
            Get
                Return m_lLSPnr
            End Get
            Set(ByVal value As Integer)
                m_lLSPnr = value
            End Set
        End Property


#Region "ITransformable implementation"

        ''' <summary>
        ''' Reported through Version; the Deserialize below does not consult it.
        ''' </summary>
        Private Const s_Version As Integer = 1


        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property


        Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' Wraps the caller's bytes, and each Utility.Deserialize call that follows takes the
            ' next field from the stream.
            Dim buffer As ArchiveStream = New ArchiveStream(transformation)
            Try
                ' The order of reads must match Serialize and SizeOf exactly. Swapping two lines
                ' would put every later field on the wrong bytes.
                Utility.Deserialize(buffer, Me.iSatzart)
                Utility.Deserialize(buffer, Me.iLgtype)
                Utility.Deserialize(buffer, Me.iNr)
                Utility.Deserialize(buffer, Me.sTyp)
                Utility.Deserialize(buffer, Me.eXA)
                Utility.Deserialize(buffer, Me.eVsA)
                Utility.Deserialize(buffer, Me.eXI)
                Utility.Deserialize(buffer, Me.eVsI)
                Utility.Deserialize(buffer, Me.eBreite)
                Utility.Deserialize(buffer, Me.eFertigDicke)
                Utility.Deserialize(buffer, Me.sProfNr)
                Utility.Deserialize(buffer, Me.lLSPnr)
            Finally
                ' Runs whether the reads succeed or throw partway, so the stream is always flushed
                ' and closed.
                buffer.Flush()
                buffer.Close()
            End Try
        End Sub

#End Region

#Region "ISimpleCloneable implementation"

        Public Function Clone() As TMKglasleiste Implements ISimpleCloneable(Of TMKglasleiste).Clone
            ' The default constructor gives the copy its own zeroed arrays, which the lines below
            ' then fill.
            Dim copy As New TMKglasleiste

            copy.iSatzart = Me.iSatzart
            copy.iLgtype = Me.iLgtype
            copy.iNr = Me.iNr
            copy.sTyp = Me.sTyp
            ' Copies into the copy's arrays rather than assigning the getter results, so the two
            ' objects never share an array.
            Array.Copy(Me.eXA, copy.eXA, Me.eXA.Length)
            Array.Copy(Me.eVsA, copy.eVsA, Me.eVsA.Length)
            Array.Copy(Me.eXI, copy.eXI, Me.eXI.Length)
            Array.Copy(Me.eVsI, copy.eVsI, Me.eVsI.Length)
            copy.eBreite = Me.eBreite
            copy.eFertigDicke = Me.eFertigDicke
            ' The cloned string goes through the setter, which wraps it again in a new FixedString
            ' of the copy's own length.
            copy.sProfNr = Me.sProfNr.Clone
            copy.lLSPnr = Me.lLSPnr

            Return copy
        End Function

#End Region

        ''' <summary>
        ''' Sums the size that Utility.SizeOf reports for each of the twelve fields, in Serialize's
        ''' order. Serialize passes this total to ArchiveStream when it creates its buffer.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 _
                + Utility.SizeOf(Me.iSatzart) _
                + Utility.SizeOf(Me.iLgtype) _
                + Utility.SizeOf(Me.iNr) _
                + Utility.SizeOf(Me.sTyp) _
                + Utility.SizeOf(Me.eXA) _
                + Utility.SizeOf(Me.eVsA) _
                + Utility.SizeOf(Me.eXI) _
                + Utility.SizeOf(Me.eVsI) _
                + Utility.SizeOf(Me.eBreite) _
                + Utility.SizeOf(Me.eFertigDicke) _
                + Utility.SizeOf(Me.sProfNr) _
                + Utility.SizeOf(Me.lLSPnr)
        End Function


        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' trnsfmtn stays Nothing until all twelve fields have been written.
            Dim buffer As ArchiveStream = New ArchiveStream(Me.SizeOf()), trnsfmtn As Byte() = Nothing
            Try
                buffer.WriteBytes(Utility.Serialize(Me.iSatzart))
                buffer.WriteBytes(Utility.Serialize(Me.iLgtype))
                buffer.WriteBytes(Utility.Serialize(Me.iNr))
                buffer.WriteBytes(Utility.Serialize(Me.sTyp))
                buffer.WriteBytes(Utility.Serialize(Me.eXA))
                buffer.WriteBytes(Utility.Serialize(Me.eVsA))
                buffer.WriteBytes(Utility.Serialize(Me.eXI))
                buffer.WriteBytes(Utility.Serialize(Me.eVsI))
                buffer.WriteBytes(Utility.Serialize(Me.eBreite))
                buffer.WriteBytes(Utility.Serialize(Me.eFertigDicke))
                buffer.WriteBytes(Utility.Serialize(Me.sProfNr))
                buffer.WriteBytes(Utility.Serialize(Me.lLSPnr))

                ' Takes the bytes out before the Finally block closes the stream.
                trnsfmtn = buffer.ToArray
            Finally
                ' Closes the buffer whether or not a write threw. If one did, the exception
                ' propagates and nothing is returned.
                buffer.Flush()
                buffer.Close()
            End Try

            Return trnsfmtn
        End Function

    End Class


End Namespace
