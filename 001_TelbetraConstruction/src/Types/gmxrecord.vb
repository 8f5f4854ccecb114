' Carries a two-character code followed by ten numbers, three 32-bit and seven 16-bit, and
' converts them to and from a byte array through ITransformable. Every value travels in one fixed
' order, sKen first and lBytesGMK last, and SizeOf, Serialize and Deserialize all repeat that
' order. Serialize sizes its stream from SizeOf before writing. Both constructors create the
' two-character sKen before anything else, so the byte-array constructor has an object to read
' into. Clone builds a separate copy that shares nothing with the original.
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    '''Dieser Typ ist nicht im PMP enthalten und stellt eine Erweiterung dar, die zur GMK-Kommunikation benötigt wird.
    ''' </summary>
    Public NotInheritable Class gmxrecord
        Implements ISimpleCloneable(Of gmxrecord)
        Implements ITransformable

        ''' <summary>
        ''' m_sKen has no field initializer, so this line is what makes sKen non-null. The sKen
        ''' setter reads m_sKen.Length and depends on it.
        ''' </summary>
        Public Sub New()
            m_sKen = New FixedString(2)
        End Sub

        Public Sub New(ByVal transformation() As Byte)
            ' Must run before Deserialize, which reads the first field into sKen.
            m_sKen = New FixedString(2)
            Deserialize(transformation)
        End Sub

        Public Property sKen() As FixedString
            Get
                Return m_sKen
            End Get
            Set(ByVal value As FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The stored length stays 2, as set by the constructors. The setter builds a new
                ' FixedString of that length from value instead of keeping the caller's object.
                m_sKen = New FixedString(m_sKen.Length, value)
            End Set
        End Property
        Public Property lLspPos() As Int32
            Get
                Return m_lLspPos
            End Get
            Set(ByVal value As Int32)
                m_lLspPos = value
            End Set
        End Property
        Public Property iLaufPfNr() As Int16
            Get
                Return m_iLaufPfNr
            End Get
            Set(ByVal value As Int16)
                m_iLaufPfNr = value
            End Set
        End Property
        Public Property iElemNr() As Int16
            Get
                Return m_iElemNr
            End Get
            Set(ByVal value As Int16)
                m_iElemNr = value
            End Set
        End Property
        Public Property iFeldNr() As Int16
            Get
                Return m_iFeldNr
            End Get
            Set(ByVal value As Int16)
                m_iFeldNr = value
            End Set
        End Property
        Public Property iVerbund() As Int16
            Get
                Return m_iVerbund
            End Get
            Set(ByVal value As Int16)
                m_iVerbund = value
            End Set
        End Property
        Public Property iGlasNr() As Int16
            Get
                Return m_iGlasNr
            End Get
            Set(ByVal value As Int16)
                m_iGlasNr = value
            End Set
        End Property
        Public Property iSprrNr() As Int16
            Get
                Return m_iSprrNr
            End Get
            Set(ByVal value As Int16)
                m_iSprrNr = value
            End Set
        End Property
        Public Property iLfdNr() As Int16
            Get
                Return m_iLfdNr
            End Get
            Set(ByVal value As Int16)
                m_iLfdNr = value
            End Set
        End Property
        Public Property lPosGMK() As Int32
            Get
                Return m_lPosGMK
            End Get
            Set(ByVal value As Int32)
                m_lPosGMK = value
            End Set
        End Property
        Public Property lBytesGMK() As Int32
            Get
                Return m_lBytesGMK
            End Get
            Set(ByVal value As Int32)
                m_lBytesGMK = value
            End Set
        End Property

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' These eleven reads must match Serialize exactly. The three Int32 values sit at different
        ''' positions among the Int16 values, so any reordering would misread the fields after it.
        ''' If the array ends early, Finally still closes the stream, and values read so far may
        ''' already have replaced the old ones.
        ''' </summary>
        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            Dim ms As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(ms, sKen)
                Utility.Deserialize(ms, lLspPos)
                Utility.Deserialize(ms, iLaufPfNr)
                Utility.Deserialize(ms, iElemNr)
                Utility.Deserialize(ms, iFeldNr)
                Utility.Deserialize(ms, iVerbund)
                Utility.Deserialize(ms, iGlasNr)
                Utility.Deserialize(ms, iSprrNr)
                Utility.Deserialize(ms, iLfdNr)
                Utility.Deserialize(ms, lPosGMK)
                Utility.Deserialize(ms, lBytesGMK)
            Finally
                ms.Flush()
                ms.Close()
            End Try
        End Sub

        ''' <summary>
        ''' sKen is cloned and then passed through the setter, which rebuilds it at length 2 again.
        ''' Every other member is a value type and is copied directly.
        ''' </summary>
        Public Function Clone() As gmxrecord Implements ISimpleCloneable(Of gmxrecord).Clone
            Dim tCloned As gmxrecord

            tCloned = New gmxrecord()
            tCloned.sKen = sKen.Clone()
            tCloned.lLspPos = lLspPos
            tCloned.iLaufPfNr = iLaufPfNr
            tCloned.iElemNr = iElemNr
            tCloned.iFeldNr = iFeldNr
            tCloned.iVerbund = iVerbund
            tCloned.iGlasNr = iGlasNr
            tCloned.iSprrNr = iSprrNr
            tCloned.iLfdNr = iLfdNr
            tCloned.lPosGMK = lPosGMK
            tCloned.lBytesGMK = lBytesGMK
            Return tCloned

        End Function

        ''' <summary>
        ''' Sums the encoded sizes of the same eleven members in the same order as Serialize.
        ''' Serialize passes this total to ArchiveStream, so a member added to one method but not to
        ''' this one would leave the two out of step.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim size As Integer
            size = 0
            size += Utility.SizeOf(sKen)
            size += Utility.SizeOf(lLspPos)
            size += Utility.SizeOf(iLaufPfNr)
            size += Utility.SizeOf(iElemNr)
            size += Utility.SizeOf(iFeldNr)
            size += Utility.SizeOf(iVerbund)
            size += Utility.SizeOf(iGlasNr)
            size += Utility.SizeOf(iSprrNr)
            size += Utility.SizeOf(iLfdNr)
            size += Utility.SizeOf(lPosGMK)
            size += Utility.SizeOf(lBytesGMK)
            Return size

        End Function

        ''' <summary>
        ''' Writes the members one after another into a stream created with SizeOf() and takes the
        ''' finished array before Finally closes the stream. A failing write still closes the
        ''' stream, and the exception propagates.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim ms As New ArchiveStream(SizeOf())
            Dim ar() As Byte = Nothing
            Try
                ms.WriteBytes(Utility.Serialize(sKen))
                ms.WriteBytes(Utility.Serialize(lLspPos))
                ms.WriteBytes(Utility.Serialize(iLaufPfNr))
                ms.WriteBytes(Utility.Serialize(iElemNr))
                ms.WriteBytes(Utility.Serialize(iFeldNr))
                ms.WriteBytes(Utility.Serialize(iVerbund))
                ms.WriteBytes(Utility.Serialize(iGlasNr))
                ms.WriteBytes(Utility.Serialize(iSprrNr))
                ms.WriteBytes(Utility.Serialize(iLfdNr))
                ms.WriteBytes(Utility.Serialize(lPosGMK))
                ms.WriteBytes(Utility.Serialize(lBytesGMK))
                ar = ms.ToArray()
            Finally
                ms.Flush()
                ms.Close()
            End Try
            Return ar
        End Function

#Region "Serialisierungs-Versionsinfo"
        ''' <summary>
        ''' Version 1 is returned by the Version property but is not written into the byte array
        ''' itself.
        ''' </summary>
        Private Const s_Version As Integer = 1
#End Region

        ''' <summary>
        ''' Remains Nothing until one of the constructors assigns it.
        ''' </summary>
        Private m_sKen As FixedString
        Private m_lLspPos As Int32
        Private m_iLaufPfNr As Int16
        Private m_iElemNr As Int16
        Private m_iFeldNr As Int16
        Private m_iVerbund As Int16
        Private m_iGlasNr As Int16
        Private m_iSprrNr As Int16
        Private m_iLfdNr As Int16
        Private m_lPosGMK As Int32
        Private m_lBytesGMK As Int32

    End Class

End Namespace
