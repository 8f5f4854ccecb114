' Holds a fixed-layout record of twenty members: fixed-width text fields, single-precision
' measures, a char, a short and a 60-entry short array. It converts the record to and from bytes
' through ArchiveStream. SizeOf, Serialize and Deserialize each walk the same twenty members in
' the same order, which defines the byte layout. Setters keep the fixed widths and the array
' length stable. Clone builds a new instance field by field, with its own array and text objects.
Namespace Types
    Public NotInheritable Class KantelDaten
        Implements ISimpleCloneable(Of KantelDaten)
        Implements ITransformable

#Region "Constants & Variables"

        ''' <summary>
        ''' The text field widths are fixed here at 4, 11, 7, 3, 3 and 118. Each setter reuses its
        ''' field's existing Length, so these initializers determine the widths for the object's
        ''' whole lifetime.
        ''' </summary>
        Private m_sHolzart As New Telbetra.Construction.Text.FixedString(4)
        ''' <summary>
        ''' New Short(59) {} holds 60 entries; the iProfTyp setter and Clone both rely on that
        ''' length.
        ''' </summary>
        Private m_iProfTyp As Short() = New Short(59) {}
        Private m_sKantelNr As New Telbetra.Construction.Text.FixedString(11)
        Private m_sHolzAusf As New Telbetra.Construction.Text.FixedString(7)
        Private m_sKantFormA As New Telbetra.Construction.Text.FixedString(3)
        Private m_sKantFormI As New Telbetra.Construction.Text.FixedString(3)
        Private m_sRest As New Telbetra.Construction.Text.FixedString(118)

        Private Const s_Version As Integer = 1

#End Region

#Region "Properties"

        Public Property sHolzart As Telbetra.Construction.Text.FixedString
            Get
                Return m_sHolzart
            End Get
            Set(value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The value is rewrapped in a new FixedString created with this field's existing
                ' Length, so the caller's object is not stored itself.
                m_sHolzart = New Telbetra.Construction.Text.FixedString(m_sHolzart.Length, value)
            End Set
        End Property

        Public Property eBrVon As Single
        Public Property eBrBis As Single
        Public Property eDiVon As Single
        Public Property eDiBis As Single
        Public Property eMaxLg As Single
        Public Property iAnzTyp As Short

        Public Property iProfTyp As Short()
            Get
                Return m_iProfTyp
            End Get
            Set(value As Short())
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                ' The array must keep exactly 60 entries. Values are copied into the existing
                ' array, so anyone holding the old reference sees the new contents.
                If m_iProfTyp.Length <> value.Length Then
                    Throw New ArgumentOutOfRangeException("value")
                End If
                Array.Copy(value, m_iProfTyp, value.Length)
            End Set
        End Property

        Public Property sKantelNr As Telbetra.Construction.Text.FixedString
            Get
                Return m_sKantelNr
            End Get
            Set(value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sKantelNr = New Telbetra.Construction.Text.FixedString(m_sKantelNr.Length, value)
            End Set
        End Property

        Public Property sHolzAusf As Telbetra.Construction.Text.FixedString
            Get
                Return m_sHolzAusf
            End Get
            Set(value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sHolzAusf = New Telbetra.Construction.Text.FixedString(m_sHolzAusf.Length, value)
            End Set
        End Property

        Public Property eBreite As Single
        Public Property eDicke As Single
        Public Property eVerschn As Single
        Public Property eLgZugabe As Single
        Public Property eGeduldVers As Single
        Public Property ePreis As Single
        Public Property sStckPreis As Char

        Public Property sKantFormA As Telbetra.Construction.Text.FixedString
            Get
                Return m_sKantFormA
            End Get
            Set(value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sKantFormA = New Telbetra.Construction.Text.FixedString(m_sKantFormA.Length, value)
            End Set
        End Property

        Public Property sKantFormI As Telbetra.Construction.Text.FixedString
            Get
                Return m_sKantFormI
            End Get
            Set(value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sKantFormI = New Telbetra.Construction.Text.FixedString(m_sKantFormI.Length, value)
            End Set
        End Property

        Public Property sRest As Telbetra.Construction.Text.FixedString
            Get
                Return m_sRest
            End Get
            Set(value As Telbetra.Construction.Text.FixedString)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sRest = New Telbetra.Construction.Text.FixedString(m_sRest.Length, value)
            End Set
        End Property

#End Region

#Region "Constructors"

        Public Sub New()
            Utility.Initialize(iProfTyp, CShort(0))
        End Sub

        ''' <summary>
        ''' Field initializers run before Deserialize, so every fixed string and the 60-entry array
        ''' already exist when the bytes are read.
        ''' </summary>
        Public Sub New(transformation As Byte())
            Deserialize(transformation)
        End Sub

#End Region

#Region "IITransformable Members"

        ''' <summary>
        ''' Gets the version of this structure definition.
        ''' </summary>
        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property


        Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize

            Dim strm As Telbetra.Framework.IO.ArchiveStream = New Telbetra.Framework.IO.ArchiveStream(transformation)

            ' These twenty reads follow exactly the order of Serialize and SizeOf. The layout
            ' carries no field tags, so adding or moving a member in one list but not the others
            ' shifts every later field.
            Try
                Utility.Deserialize(strm, sHolzart)
                Utility.Deserialize(strm, eBrVon)
                Utility.Deserialize(strm, eBrBis)
                Utility.Deserialize(strm, eDiVon)
                Utility.Deserialize(strm, eDiBis)
                Utility.Deserialize(strm, eMaxLg)
                Utility.Deserialize(strm, iAnzTyp)
                Utility.Deserialize(strm, iProfTyp)
                Utility.Deserialize(strm, sKantelNr)
                Utility.Deserialize(strm, sHolzAusf)
                Utility.Deserialize(strm, eBreite)
                Utility.Deserialize(strm, eDicke)
                Utility.Deserialize(strm, eVerschn)
                Utility.Deserialize(strm, eLgZugabe)
                Utility.Deserialize(strm, eGeduldVers)
                Utility.Deserialize(strm, ePreis)
                Utility.Deserialize(strm, sStckPreis)
                Utility.Deserialize(strm, sKantFormA)
                Utility.Deserialize(strm, sKantFormI)
                Utility.Deserialize(strm, sRest)
            Finally
                strm.Flush()
                strm.Close()
            End Try

        End Sub

#End Region

#Region "ISimpleCloneable(Of KantelDaten) Members"

        Public Function Clone() As KantelDaten Implements ISimpleCloneable(Of KantelDaten).Clone
            ' The parameterless constructor gives the copy its own 60-entry array for Array.Copy
            ' to fill. Short is a value type, so the copy does not share entries with this
            ' instance.
            Dim kantel As New KantelDaten()

            ' Each fixed string is cloned and then passed through the setter, which wraps it again
            ' at the copy's own width.
            kantel.sHolzart = sHolzart.Clone()
            kantel.eBrVon = eBrVon
            kantel.eBrBis = eBrBis
            kantel.eDiVon = eDiVon
            kantel.eDiBis = eDiBis
            kantel.eMaxLg = eMaxLg
            kantel.iAnzTyp = iAnzTyp
            Array.Copy(iProfTyp, kantel.iProfTyp, iProfTyp.Length)
            kantel.sKantelNr = sKantelNr.Clone()
            kantel.sHolzAusf = sHolzAusf.Clone()
            kantel.eBreite = eBreite
            kantel.eDicke = eDicke
            kantel.eVerschn = eVerschn
            kantel.eLgZugabe = eLgZugabe
            kantel.eGeduldVers = eGeduldVers
            kantel.ePreis = ePreis
            kantel.sStckPreis = sStckPreis
            kantel.sKantFormA = sKantFormA.Clone()
            kantel.sKantFormI = sKantFormI.Clone()
            kantel.sRest = sRest.Clone()

            Return kantel
        End Function

#End Region

#Region "Serialization"

        ''' <summary>
        ''' Sums the sizes of all twenty members in layout order; Serialize uses the total as its
        ''' stream's starting capacity.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Return 0 +
                Utility.SizeOf(sHolzart) +
                Utility.SizeOf(eBrVon) +
                Utility.SizeOf(eBrBis) +
                Utility.SizeOf(eDiVon) +
                Utility.SizeOf(eDiBis) +
                Utility.SizeOf(eMaxLg) +
                Utility.SizeOf(iAnzTyp) +
                Utility.SizeOf(iProfTyp) +
                Utility.SizeOf(sKantelNr) +
                Utility.SizeOf(sHolzAusf) +
                Utility.SizeOf(eBreite) +
                Utility.SizeOf(eDicke) +
                Utility.SizeOf(eVerschn) +
                Utility.SizeOf(eLgZugabe) +
                Utility.SizeOf(eGeduldVers) +
                Utility.SizeOf(ePreis) +
                Utility.SizeOf(sStckPreis) +
                Utility.SizeOf(sKantFormA) +
                Utility.SizeOf(sKantFormI) +
                Utility.SizeOf(sRest)
        End Function


        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            ' Writes each member's bytes in the same order that Deserialize reads them.
            Dim strm As Telbetra.Framework.IO.ArchiveStream = New Telbetra.Framework.IO.ArchiveStream(SizeOf())
            Dim data As Byte() = Nothing

            Try
                strm.WriteBytes(Utility.Serialize(sHolzart))
                strm.WriteBytes(Utility.Serialize(eBrVon))
                strm.WriteBytes(Utility.Serialize(eBrBis))
                strm.WriteBytes(Utility.Serialize(eDiVon))
                strm.WriteBytes(Utility.Serialize(eDiBis))
                strm.WriteBytes(Utility.Serialize(eMaxLg))
                strm.WriteBytes(Utility.Serialize(iAnzTyp))
                strm.WriteBytes(Utility.Serialize(iProfTyp))
                strm.WriteBytes(Utility.Serialize(sKantelNr))
                strm.WriteBytes(Utility.Serialize(sHolzAusf))
                strm.WriteBytes(Utility.Serialize(eBreite))
                strm.WriteBytes(Utility.Serialize(eDicke))
                strm.WriteBytes(Utility.Serialize(eVerschn))
                strm.WriteBytes(Utility.Serialize(eLgZugabe))
                strm.WriteBytes(Utility.Serialize(eGeduldVers))
                strm.WriteBytes(Utility.Serialize(ePreis))
                strm.WriteBytes(Utility.Serialize(sStckPreis))
                strm.WriteBytes(Utility.Serialize(sKantFormA))
                strm.WriteBytes(Utility.Serialize(sKantFormI))
                strm.WriteBytes(Utility.Serialize(sRest))

                ' ToArray runs inside the Try, before Finally closes the stream.
                data = strm.ToArray()
            Finally
                strm.Flush()
                strm.Close()
            End Try

            Return data
        End Function


#End Region

    End Class
End Namespace
