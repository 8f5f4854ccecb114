' Defines several record classes made of plain properties, and each one can copy itself through
' Clone. FormatFuerZahl, FormularTexteZaehler and FuehrungsDaten also implement ITransformable.
' Serialize sizes an ArchiveStream with SizeOf, writes every field through Utility.Serialize in
' declaration order and returns the bytes. Deserialize and the byte-array constructor read the
' fields back through Utility.Deserialize in the same order. No field names or version number
' travel with the bytes, so SizeOf, Serialize, Deserialize and Clone of each class must list the
' same fields in the same order. String properties reject Nothing, and fixed-size members keep the
' length set by their initializer.
Imports Telbetra.Construction.Gateways.Common
Imports Telbetra.Construction.Text
Imports Telbetra.Framework.IO

Namespace Types
    ''' <summary>
    ''' Holds two Int16 values and one string. The string is never Nothing because its backing field
    ''' starts as String.Empty and the setter refuses Nothing. The class has no byte form here and
    ''' is copied only through Clone.
    ''' </summary>
    Public NotInheritable Class FluegelFlucht
        Implements ISimpleCloneable(Of FluegelFlucht)

        ' ** Fields


        ' ** Properties

        Public Property iIdx As Int16

        Public Property iRnr As Int16

        Public Property sKurs As String
            Get
                Return m_sKurs
            End Get
            Set(value As String)
                ' Refusing Nothing lets Clone and callers use sKurs without null checks. Passing
                ' Nothing raises ArgumentNullException with the parameter name "value".
                If value Is Nothing Then Throw New ArgumentNullException("value")

                m_sKurs = value
            End Set
        End Property
        Private m_sKurs As String = String.Empty


        ' ** Methods

        Public Function Clone() As FluegelFlucht Implements ISimpleCloneable(Of FluegelFlucht).Clone
            ' Copies each property one by one. Sharing the string reference is harmless because
            ' .NET strings are immutable, so changing the clone never affects the original.
            Return New FluegelFlucht() With
            {
            .iIdx = Me.iIdx,
            .iRnr = Me.iRnr,
            .sKurs = Me.sKurs
            }
        End Function


    End Class

    ''' <summary>
    ''' Holds eleven values: one FixedString, a Char and nine Int16 values. They round-trip through
    ''' bytes: Serialize writes them in declaration order, Deserialize reads them back in that
    ''' order, and SizeOf predicts the buffer size. A new field must be added to SizeOf, Serialize,
    ''' Deserialize and Clone at the same position.
    ''' </summary>
    Public NotInheritable Class FormatFuerZahl
        Implements ITransformable, ISimpleCloneable(Of FormatFuerZahl)

        ' ** Constants

        Private Const s_Version As Int32 = 1


        ' ** Fields


        ' ** Constructor

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Field initializers run before this constructor body, so m_Runden already exists as a
        ''' length-10 FixedString when Deserialize fills the properties from the bytes.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            ' ** Deserialisierung durchfuehren
            Deserialize(transformation)
        End Sub

        ' ** Properties

        Public Property Runden As FixedString
            Get
                Return m_Runden
            End Get
            Set(value As FixedString)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                ' The new FixedString takes its length from the current field, not from value.
                ' Runden therefore keeps the length of 10 set by the initializer below, whatever
                ' the caller passes. The field is never replaced by the caller's own object.
                m_Runden = New FixedString(m_Runden.Length, value)
            End Set
        End Property
        ''' <summary>
        ''' This initializer is the only place the length of Runden is chosen. The setter above
        ''' carries that length forward on every assignment.
        ''' </summary>
        Private m_Runden As New FixedString(10)

        Public Property MitFormat As Int16

        Public Property NachKomma As Int16

        Public Property StellenCut As Int16

        Public Property StellenGes As Int16

        Public Property ASCIIVorKomma As Int16

        Public Property ASCIITausend As Int16

        Public Property ASCIIKomma As Int16

        Public Property ASCIINachKomma As Int16

        Public Property LiReBuend As Char

        Public Property VorZeichenPos As Int16

        ''' <summary>
        ''' Returns the constant s_Version, which is 1. Deserialize reads no version from the bytes,
        ''' so the layout is fixed only by the field order shared by Serialize and Deserialize.
        ''' </summary>
        Public ReadOnly Property Version As Int32 Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ' ** Methods

        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            ' The stream reads from the given array. Fields must come out in exactly the order
            ' Serialize wrote them. Moving one line here without moving its twin in Serialize
            ' shifts the values; for example, swapping NachKomma and StellenCut would load each
            ' one into the other.
            Dim stream As New ArchiveStream(transformation)

            Try
                Utility.Deserialize(stream, Runden)
                Utility.Deserialize(stream, MitFormat)
                Utility.Deserialize(stream, NachKomma)
                Utility.Deserialize(stream, StellenCut)
                Utility.Deserialize(stream, StellenGes)
                Utility.Deserialize(stream, ASCIIVorKomma)
                Utility.Deserialize(stream, ASCIITausend)
                Utility.Deserialize(stream, ASCIIKomma)
                Utility.Deserialize(stream, ASCIINachKomma)
                Utility.Deserialize(stream, LiReBuend)
                Utility.Deserialize(stream, VorZeichenPos)
            Finally
                ' The Finally block flushes and closes the stream even if a read throws. A short
                ' or malformed array therefore still releases the stream before the exception
                ' reaches the caller.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Clone() As FormatFuerZahl Implements ISimpleCloneable(Of FormatFuerZahl).Clone
            ' Runden is cloned and then passed through its setter, which wraps it in another
            ' FixedString of length 10, so the copy holds its own FixedString object. All other
            ' members are value types and copy directly.
            Return New FormatFuerZahl() With
            {
            .Runden = Me.Runden.Clone(),
            .MitFormat = Me.MitFormat,
            .NachKomma = Me.NachKomma,
            .StellenCut = Me.StellenCut,
            .StellenGes = Me.StellenGes,
            .ASCIIVorKomma = Me.ASCIIVorKomma,
            .ASCIITausend = Me.ASCIITausend,
            .ASCIIKomma = Me.ASCIIKomma,
            .ASCIINachKomma = Me.ASCIINachKomma,
            .LiReBuend = Me.LiReBuend,
            .VorZeichenPos = Me.VorZeichenPos
            }
        End Function

        Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
            ' Adds up what Utility.SizeOf reports for each of the eleven fields that Serialize
            ' writes. Serialize uses this total as the stream's starting size, so the two lists
            ' must match.
            Return 0 +
            Utility.SizeOf(Me.Runden) +
            Utility.SizeOf(Me.MitFormat) +
            Utility.SizeOf(Me.NachKomma) +
            Utility.SizeOf(Me.StellenCut) +
            Utility.SizeOf(Me.StellenGes) +
            Utility.SizeOf(Me.ASCIIVorKomma) +
            Utility.SizeOf(Me.ASCIITausend) +
            Utility.SizeOf(Me.ASCIIKomma) +
            Utility.SizeOf(Me.ASCIINachKomma) +
            Utility.SizeOf(Me.LiReBuend) +
            Utility.SizeOf(Me.VorZeichenPos)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            Dim stream As New ArchiveStream(SizeOf())
            Dim retVal As Byte() = Nothing

            Try
                stream.WriteBytes(Utility.Serialize(Runden))
                stream.WriteBytes(Utility.Serialize(MitFormat))
                stream.WriteBytes(Utility.Serialize(NachKomma))
                stream.WriteBytes(Utility.Serialize(StellenCut))
                stream.WriteBytes(Utility.Serialize(StellenGes))
                stream.WriteBytes(Utility.Serialize(ASCIIVorKomma))
                stream.WriteBytes(Utility.Serialize(ASCIITausend))
                stream.WriteBytes(Utility.Serialize(ASCIIKomma))
                stream.WriteBytes(Utility.Serialize(ASCIINachKomma))
                stream.WriteBytes(Utility.Serialize(LiReBuend))
                stream.WriteBytes(Utility.Serialize(VorZeichenPos))

                ' ToArray is taken inside Try, before the stream is closed. If any write throws,
                ' retVal is never assigned and the exception leaves the method after the Finally
                ' block runs.
                retVal = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try

            Return retVal
        End Function


    End Class

    ''' <summary>
    ''' Holds a number plus 21 strings. The array belongs to the instance and is never replaced,
    ''' only overwritten element by element.
    ''' </summary>
    Public NotInheritable Class FormularTexte
        Implements ISimpleCloneable(Of FormularTexte)

        ' ** Fields


        ' ** Constructor

        Public Sub New()
            ' Passes the instance's own 21-element array to Utility.Initialize, together with
            ' String.Empty. It goes through the getter, not the setter, so no length check applies
            ' here.
            Utility.Initialize(sText, String.Empty)
        End Sub

        ' ** Properties

        Public Property iTextNr As Int16

        Public Property sText As String()
            Get
                ' Returns the internal array itself. A caller that writes sText(3) = "x" changes
                ' this object directly.
                Return m_sText
            End Get
            Set(value As String())
                If value Is Nothing Then Throw New ArgumentNullException("value")
                ' Accepts only arrays with exactly as many elements as the internal one, which is
                ' 21. For example, an array declared New String(19) {} has 20 elements and raises
                ' ArgumentOutOfRangeException.
                If m_sText.Length <> value.Length Then Throw New ArgumentOutOfRangeException("value")

                ' Copies the elements into the existing array, so the caller's array is not kept
                ' and later changes to it do not reach this object.
                Array.Copy(value, m_sText, value.Length)
            End Set
        End Property
        ''' <summary>
        ''' New String(20) {} sets an upper bound of 20 in VB, which gives 21 elements with indices
        ''' 0 through 20.
        ''' </summary>
        Private m_sText As String() = New String(20) {}


        ' ** Methods


        Public Function Clone() As FormularTexte Implements ISimpleCloneable(Of FormularTexte).Clone
            ' The new instance already has its own 21-element array from its constructor.
            ' Utility.Clone below receives both arrays, source first and target second.
            Dim retVal As New FormularTexte()

            ' *****************************************************
            ' *** Eigenschaften kopieren...
            retVal.iTextNr = Me.iTextNr
            Utility.Clone(Me.sText, retVal.sText)

            Return retVal
        End Function


    End Class

    ''' <summary>
    ''' Holds five Int16 values and round-trips them through bytes in the same way as
    ''' FormatFuerZahl: fixed field order, no version check, and a buffer sized by SizeOf.
    ''' </summary>
    Public NotInheritable Class FormularTexteZaehler
        Implements ITransformable, ISimpleCloneable(Of FormularTexteZaehler)

        ' ** Constants

        Private Const s_Version As Int32 = 1


        ' ** Fields


        ' ** Constructor

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Builds the object straight from bytes made by Serialize. The array must hold the five
        ''' values in the order Serialize writes them.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            ' ** Deserialisierung durchfuehren
            Deserialize(transformation)
        End Sub

        ' ** Properties

        Public Property iCaption As Int16

        Public Property iMenu As Int16

        Public Property iTooltip As Int16

        Public Property iListView As Int16

        Public Property iAuswahlMenu As Int16

        Public ReadOnly Property Version As Int32 Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property


        ' ** Methods

        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            ' Reads iCaption, iMenu, iTooltip, iListView and iAuswahlMenu in that order. The
            ' Finally block closes the stream even if a read fails.
            Dim stream As New ArchiveStream(transformation)

            Try
                Utility.Deserialize(stream, Me.iCaption)
                Utility.Deserialize(stream, Me.iMenu)
                Utility.Deserialize(stream, Me.iTooltip)
                Utility.Deserialize(stream, Me.iListView)
                Utility.Deserialize(stream, Me.iAuswahlMenu)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub


        Public Function Clone() As FormularTexteZaehler Implements ISimpleCloneable(Of FormularTexteZaehler).Clone
            Return New FormularTexteZaehler() With
            {
            .iCaption = Me.iCaption,
            .iMenu = Me.iMenu,
            .iTooltip = Me.iTooltip,
            .iListView = Me.iListView,
            .iAuswahlMenu = Me.iAuswahlMenu
            }
        End Function

        ''' <summary>
        ''' All five fields are Int16, so the total is five times what Utility.SizeOf reports for
        ''' one Int16.
        ''' </summary>
        Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
            Return 0 +
            Utility.SizeOf(Me.iCaption) +
            Utility.SizeOf(Me.iMenu) +
            Utility.SizeOf(Me.iTooltip) +
            Utility.SizeOf(Me.iListView) +
            Utility.SizeOf(Me.iAuswahlMenu)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream starts at the size from SizeOf, which lists the same five fields that are
            ' written below.
            Dim stream As New ArchiveStream(SizeOf())
            Dim retVal As Byte() = Nothing

            Try
                stream.WriteBytes(Utility.Serialize(Me.iCaption))
                stream.WriteBytes(Utility.Serialize(Me.iMenu))
                stream.WriteBytes(Utility.Serialize(Me.iTooltip))
                stream.WriteBytes(Utility.Serialize(Me.iListView))
                stream.WriteBytes(Utility.Serialize(Me.iAuswahlMenu))

                retVal = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try

            Return retVal
        End Function


    End Class

    ''' <summary>
    ''' Holds twelve settings: five Booleans, five Singles and two strings. They are copied only
    ''' through Clone, and the class has no byte form here.
    ''' </summary>
    Public NotInheritable Class FremdRolladen
        Implements ISimpleCloneable(Of FremdRolladen)

        ' ** Fields


        ' ** Properites

        Public Property bAktiv As Boolean

        Public Property bLoeschen As Boolean

        Public Property bAufsatz As Boolean

        Public Property bVermassungInnerhalb As Boolean

        Public Property bTeilungAufPfosten As Boolean

        Public Property eKastenHoehe As Single

        Public Property eZugabeLinks As Single

        Public Property eZugabeRechts As Single

        Public Property eKorrOben As Single

        Public Property eKorrUnten As Single

        Public Property sTypNr As String
            Get
                Return m_sTypNr
            End Get
            Set(value As String)
                ' Like sFeldaufteilung below, sTypNr refuses Nothing and starts as String.Empty,
                ' so both strings are always non-null.
                If value Is Nothing Then Throw New ArgumentNullException("value")

                m_sTypNr = value
            End Set
        End Property
        Private m_sTypNr As String = String.Empty

        Public Property sFeldaufteilung As String
            Get
                Return m_sFeldaufteilung
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                m_sFeldaufteilung = value
            End Set
        End Property
        Private m_sFeldaufteilung As String = String.Empty


        ' ** Methods

        Public Function Clone() As FremdRolladen Implements ISimpleCloneable(Of FremdRolladen).Clone
            ' Copies all twelve properties. The string setters cannot throw here because the
            ' source values are never Nothing.
            Return New FremdRolladen() With
            {
            .bAktiv = Me.bAktiv,
            .bLoeschen = Me.bLoeschen,
            .bAufsatz = Me.bAufsatz,
            .bVermassungInnerhalb = Me.bVermassungInnerhalb,
            .bTeilungAufPfosten = Me.bTeilungAufPfosten,
            .eKastenHoehe = Me.eKastenHoehe,
            .eZugabeLinks = Me.eZugabeLinks,
            .eZugabeRechts = Me.eZugabeRechts,
            .eKorrOben = Me.eKorrOben,
            .eKorrUnten = Me.eKorrUnten,
            .sTypNr = Me.sTypNr,
            .sFeldaufteilung = Me.sFeldaufteilung
            }
        End Function


    End Class

    ''' <summary>
    ''' Holds thirteen values and round-trips them through bytes. Serialize, Deserialize, SizeOf and
    ''' Clone all list the thirteen fields in the same order.
    ''' </summary>
    Public NotInheritable Class FuehrungsDaten
        Implements ITransformable, ISimpleCloneable(Of FuehrungsDaten)

        ' ** Constants

        Private Const s_Version As Int32 = 1


        ' ** Fields


        ' ** Constructor

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The array must hold, in order, three Int16 values, a Boolean, a Char, seven Singles and
        ''' a final Boolean, matching Serialize.
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            ' ** Deserialisierung durchfuehren
            Deserialize(transformation)
        End Sub

        ' ** Properties

        Public Property iIdx As Int16

        Public Property iPtrProfil As Int16

        Public Property iLieferArt As Int16

        Public Property bDoppelteFuehrung As Boolean

        Public Property sSitzFuehrung As Char

        Public Property eNuttiefeAbz As Single

        Public Property eNuttiefe As Single

        Public Property eNuttiefeAlu As Single

        Public Property eBreite As Single

        Public Property eBreiteBer As Single

        Public Property eNippel As Single

        Public Property eDicke As Single

        Public Property bZubehoerDa As Boolean

        Public ReadOnly Property Version As Int32 Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property


        ' ** Methods

        Public Sub Deserialize(ByVal transformation As Byte()) Implements ITransformable.Deserialize
            ' Reads the thirteen fields in Serialize's order. A field added only to Serialize
            ' would shift every value read after the point where it was inserted, down to
            ' bZubehoerDa.
            Dim stream As New ArchiveStream(transformation)

            Try
                Utility.Deserialize(stream, iIdx)
                Utility.Deserialize(stream, iPtrProfil)
                Utility.Deserialize(stream, iLieferArt)
                Utility.Deserialize(stream, bDoppelteFuehrung)
                Utility.Deserialize(stream, sSitzFuehrung)
                Utility.Deserialize(stream, eNuttiefeAbz)
                Utility.Deserialize(stream, eNuttiefe)
                Utility.Deserialize(stream, eNuttiefeAlu)
                Utility.Deserialize(stream, eBreite)
                Utility.Deserialize(stream, eBreiteBer)
                Utility.Deserialize(stream, eNippel)
                Utility.Deserialize(stream, eDicke)
                Utility.Deserialize(stream, bZubehoerDa)
            Finally
                stream.Flush()
                stream.Close()
            End Try
        End Sub

        Public Function Clone() As FuehrungsDaten Implements ISimpleCloneable(Of FuehrungsDaten).Clone
            ' Uses the parameterless constructor, so every value comes from the initializer list.
            ' A property left out of this list keeps its type's default value in the copy.
            Return New FuehrungsDaten With
                {
                .iIdx = Me.iIdx,
                .iPtrProfil = Me.iPtrProfil,
                .iLieferArt = Me.iLieferArt,
                .bDoppelteFuehrung = Me.bDoppelteFuehrung,
                .sSitzFuehrung = Me.sSitzFuehrung,
                .eNuttiefeAbz = Me.eNuttiefeAbz,
                .eNuttiefe = Me.eNuttiefe,
                .eNuttiefeAlu = Me.eNuttiefeAlu,
                .eBreite = Me.eBreite,
                .eBreiteBer = Me.eBreiteBer,
                .eNippel = Me.eNippel,
                .eDicke = Me.eDicke,
                .bZubehoerDa = Me.bZubehoerDa
                }
        End Function

        ''' <summary>
        ''' Covers all thirteen serialized fields. Serialize uses the total as the starting size of
        ''' its stream.
        ''' </summary>
        Public Function SizeOf() As Int32 Implements ITransformable.SizeOf
            Return 0 +
            Utility.SizeOf(Me.iIdx) +
            Utility.SizeOf(Me.iPtrProfil) +
            Utility.SizeOf(Me.iLieferArt) +
            Utility.SizeOf(Me.bDoppelteFuehrung) +
            Utility.SizeOf(Me.sSitzFuehrung) +
            Utility.SizeOf(Me.eNuttiefeAbz) +
            Utility.SizeOf(Me.eNuttiefe) +
            Utility.SizeOf(Me.eNuttiefeAlu) +
            Utility.SizeOf(Me.eBreite) +
            Utility.SizeOf(Me.eBreiteBer) +
            Utility.SizeOf(Me.eNippel) +
            Utility.SizeOf(Me.eDicke) +
            Utility.SizeOf(Me.bZubehoerDa)
        End Function

        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' Follows the same pattern as the other Serialize methods: fields are written in
            ' declaration order, and the stream is closed in Finally whether or not every write
            ' succeeds.
            Dim stream As New ArchiveStream(SizeOf())
            Dim retVal As Byte() = Nothing

            Try
                stream.WriteBytes(Utility.Serialize(Me.iIdx))
                stream.WriteBytes(Utility.Serialize(Me.iPtrProfil))
                stream.WriteBytes(Utility.Serialize(Me.iLieferArt))
                stream.WriteBytes(Utility.Serialize(Me.bDoppelteFuehrung))
                stream.WriteBytes(Utility.Serialize(Me.sSitzFuehrung))
                stream.WriteBytes(Utility.Serialize(Me.eNuttiefeAbz))
                stream.WriteBytes(Utility.Serialize(Me.eNuttiefe))
                stream.WriteBytes(Utility.Serialize(Me.eNuttiefeAlu))
                stream.WriteBytes(Utility.Serialize(Me.eBreite))
                stream.WriteBytes(Utility.Serialize(Me.eBreiteBer))
                stream.WriteBytes(Utility.Serialize(Me.eNippel))
                stream.WriteBytes(Utility.Serialize(Me.eDicke))
                stream.WriteBytes(Utility.Serialize(Me.bZubehoerDa))

                retVal = stream.ToArray()
            Finally
                stream.Flush()
                stream.Close()
            End Try

            Return retVal
        End Function


    End Class

    ''' <summary>
    ''' Holds a Boolean, three Int16 values and two strings that are never Nothing. It can be copied
    ''' through Clone but has no byte form here.
    ''' </summary>
    Public NotInheritable Class FuellungsAuswahlDaten
        Implements ISimpleCloneable(Of FuellungsAuswahlDaten)

        ' ** Constructor

        Public Sub New()
        End Sub

        ' ** Properites

        Public Property bBelegt As Boolean

        Public Property iJpgAussen As Int16

        Public Property iJpgInnen As Int16

        Public Property iFuellVariante As Int16

        Public Property sSkizzeAussen As String
            Get
                Return m_sSkizzeAussen
            End Get
            Set(value As String)
                ' Refusing Nothing here and in sSkizzeInnen lets Clone copy both strings without
                ' checks. Callers can rely on getting at least String.Empty.
                If value Is Nothing Then Throw New ArgumentNullException("value")

                m_sSkizzeAussen = value
            End Set
        End Property
        Private m_sSkizzeAussen As String = String.Empty

        Public Property sSkizzeInnen As String
            Get
                Return m_sSkizzeInnen
            End Get
            Set(value As String)
                If value Is Nothing Then Throw New ArgumentNullException("value")

                m_sSkizzeInnen = value
            End Set
        End Property
        Private m_sSkizzeInnen As String = String.Empty


        ' ** Methods

        Public Function Clone() As FuellungsAuswahlDaten Implements ISimpleCloneable(Of FuellungsAuswahlDaten).Clone
            ' Copies all six properties. The strings are shared references, which is harmless
            ' because strings are immutable.
            Return New FuellungsAuswahlDaten() With
            {
            .bBelegt = Me.bBelegt,
            .iJpgAussen = Me.iJpgAussen,
            .iJpgInnen = Me.iJpgInnen,
            .iFuellVariante = Me.iFuellVariante,
            .sSkizzeAussen = Me.sSkizzeAussen,
            .sSkizzeInnen = Me.sSkizzeInnen
            }
        End Function


    End Class

End Namespace
