' Holds one fixed-width record that maps a colour key to production text, pallet numbers and a
' group code, and converts it to and from a byte array. Deserialize reads the seven fields from an
' ArchiveStream, and Serialize writes them in the same order into a stream sized by SizeOf. All
' three methods must therefore list the same fields in the same order. Clone builds a new instance
' and copies each field into it. The setters reject Nothing, and every field starts with a new
' instance, so the other methods can use the fields without null checks.
Imports Telbetra.Framework.IO
Imports System.ServiceModel

Namespace Types
    ''' <summary>
    ''' Tabelle zur Mapping-Konvertierung benötigten Farbzuordnung von Uniprof auf alle Hersteller
    ''' </summary>
    ''' <remarks>Legacy: PRFFARB.REP</remarks>
    Public NotInheritable Class UmFarbzuordnung
        Implements ISimpleCloneable(Of UmFarbzuordnung), ITransformable


#Region "Members"

        ''' <summary>
        ''' Alphanummerischer Schlüssel  -> Aus 7-Stelliger Ausführungsziffer besteht aus KzLack & Art des Lacks + 1-Stellige KZ_PALNR + 4 Stellen AUSF_ID
        ''' </summary>
        Private m_sSchluessel As New Byte24

        ''' <summary>
        ''' ProduktionsbezeichnungProduktionsbezeichnung, wenn AusfGrp nicht gefüllt
        ''' </summary>
        Private m_sAusfText As New Byte30

        ''' <summary>
        ''' Palettennummer, wenn //LACKART/Ausf_Grp nicht gefüllt
        ''' </summary>
        Private m_sPalettenNr As New Byte3

        ''' <summary>
        ''' Internes Kürzel
        ''' </summary>
        Private m_sAusfGrp As New Byte2S

        ''' <summary>
        ''' Palettennummer für Zusatzprofile, wenn //LACKART/Ausf_Grp nicht gefüllt
        ''' </summary>
        Private m_sPalettenNrZusatzprof As New Byte3

        ''' <summary>
        ''' Produktionsbezeichnung für Zusatzprofile,wenn AusfGrp nicht gefüllt
        ''' </summary>
        Private m_sAusfTextZusatzprofil As New Byte30

        ''' <summary>
        ''' Frei
        ''' </summary>
        Private m_sFrei(17) As Byte1

#End Region

#Region "Properties"

        ''' <summary>
        ''' Alphanummerischer Schlüssel  -> Aus 7-Stelliger Ausführungsziffer besteht aus KzLack & Art des Lacks + 1-Stellige KZ_PALNR + 4 Stellen AUSF_ID
        ''' </summary>
        ''' <remarks>Legacy: AusfZiffer -> Uniprof</remarks>
        Public Property sSchluessel() As Byte24
            Get
                Return m_sSchluessel
            End Get
            Set(ByVal Value As Byte24)
                ' Rejecting Nothing keeps the field non-null, which SizeOf, Serialize and Clone
                ' rely on when they call into it without checks.
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sSchluessel = Value
            End Set
        End Property

        ''' <summary>
        ''' ProduktionsbezeichnungProduktionsbezeichnung, wenn AusfGrp nicht gefüllt
        ''' </summary>
        ''' <remarks>Legacy: AusfText -> Uniprof</remarks>
        Public Property sAusfText() As Byte30
            Get
                Return m_sAusfText
            End Get
            Set(ByVal Value As Byte30)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sAusfText = Value
            End Set
        End Property

        ''' <summary>
        ''' Palettennummer, wenn //LACKART/Ausf_Grp nicht gefüllt
        ''' </summary>
        ''' <remarks>Legacy: PalettenNr </remarks>
        Public Property sPalettenNr() As Byte3
            Get
                Return m_sPalettenNr
            End Get
            Set(ByVal Value As Byte3)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sPalettenNr = Value
            End Set
        End Property

        ''' <summary>
        ''' Internes Kürzle
        ''' </summary>
        ''' <remarks>Legacy: AusfGrp</remarks>
        Public Property sAusfGrp() As Byte2S
            Get
                Return m_sAusfGrp
            End Get
            Set(ByVal Value As Byte2S)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sAusfGrp = Value
            End Set
        End Property


        ''' <summary>
        ''' Palettennummer für Zusatzprofile, wenn //LACKART/Ausf_Grp nicht gefüllt
        ''' </summary>
        ''' <remarks>Legacy: PalettenNrZusatzprof -> Uniprof</remarks>
        Public Property sPalettenNrZusatzprof() As Byte3
            Get
                Return m_sPalettenNrZusatzprof
            End Get
            Set(ByVal Value As Byte3)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sPalettenNrZusatzprof = Value
            End Set
        End Property


        ''' <summary>
        ''' Produktionsbezeichnung für Zusatzprofile,wenn AusfGrp nicht gefüllt
        ''' </summary>
        ''' <remarks>Legacy: AusfTextZusatzprofil -> Uniprof</remarks>
        Public Property sAusfTextZusatzprofil() As Byte30
            Get
                Return m_sAusfTextZusatzprofil
            End Get
            Set(ByVal Value As Byte30)
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                m_sAusfTextZusatzprofil = Value
            End Set
        End Property

        ''' <summary>
        ''' Frei
        ''' </summary>
        Public Property sFrei() As Byte1()
            Get
                ' Returns the internal array itself rather than a copy, so a caller that assigns
                ' to an element changes this record directly.
                Return m_sFrei
            End Get
            Set(ByVal Value As Byte1())
                If Value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If

                ' The declaration m_sFrei(17) gives 18 elements (indices 0 to 17), so only an
                ' 18-element array is accepted, which keeps the record's serialized width fixed.
                If (m_sFrei.Length <> Value.Length) Then
                    Throw New ArgumentOutOfRangeException("value")
                End If

                ' Copies into the existing array instead of replacing the reference, so the field
                ' keeps its length and any array reference obtained earlier from the getter still
                ' points at the live data.
                Array.Copy(Value, m_sFrei, Value.Length)
            End Set
        End Property

#End Region

#Region "Constructor"

        ''' <summary>
        ''' Default Constructor
        ''' </summary>
        Public Sub New()
            ' The getter returns the field itself, so whatever Initialize does to the array's
            ' elements lands directly in m_sFrei.
            Initialize(sFrei)
        End Sub

        ''' <summary>
        ''' Deserialization Constructor
        ''' </summary>
        Public Sub New(ByVal transformation As Byte())
            ' The free array is initialized before Deserialize runs, so the reads fill an object
            ' whose every field is already in place.
            Initialize(sFrei)
            Deserialize(transformation)
        End Sub

#End Region

#Region "DATA Version Properties"

        ''' <summary>
        ''' Data Version for Serialization. 
        ''' </summary>
        Private Const s_Version As Integer = 1

        ''' <summary>
        ''' Reports the constant s_Version through ITransformable. The value is fixed per class and
        ''' is not part of the byte array that Serialize produces.
        ''' </summary>
        Public ReadOnly Property Version() As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

#End Region

#Region "Serialization Methods"

        Public Sub Deserialize(ByVal transformation() As Byte) Implements ITransformable.Deserialize
            ' Fields are read back in declaration order. This order must match the write order in
            ' Serialize, or bytes end up in the wrong fields.
            Dim objStream As New ArchiveStream(transformation)
            Try
                Utility.Deserialize(objStream, sSchluessel)
                Utility.Deserialize(objStream, sAusfText)
                Utility.Deserialize(objStream, sPalettenNr)
                Utility.Deserialize(objStream, sAusfGrp)
                Utility.Deserialize(objStream, sPalettenNrZusatzprof)
                Utility.Deserialize(objStream, sAusfTextZusatzprofil)
                ' The free block is read last, matching its position as the final field written by
                ' Serialize and counted by SizeOf.
                Utility.Deserialize(objStream, sFrei)

            Finally
                ' The Finally block flushes and closes the stream even when one of the reads
                ' throws. The exception still propagates to the caller after the stream is closed.
                objStream.Flush()
                objStream.Close()
            End Try
        End Sub

#End Region

#Region "Clone"

        Public Function Clone() As UmFarbzuordnung Implements ISimpleCloneable(Of UmFarbzuordnung).Clone
            ' The new instance already has its own fresh fields and an initialized free array, so
            ' each assignment below replaces a field through the null-checking setter.
            Dim newEntity As New UmFarbzuordnung

            newEntity.sSchluessel = sSchluessel.Clone()
            newEntity.sAusfText = sAusfText.Clone()
            newEntity.sPalettenNr = sPalettenNr.Clone()
            newEntity.sAusfGrp = sAusfGrp.Clone()
            newEntity.sPalettenNrZusatzprof = sPalettenNrZusatzprof.Clone()
            newEntity.sAusfTextZusatzprofil = sAusfTextZusatzprofil.Clone()
            ' The free array is not assigned through the setter. Utility.Clone is handed this
            ' record's array and the target's own array, so the copy fills the array that the new
            ' instance already owns.
            Utility.Clone(sFrei, newEntity.sFrei)
            Return newEntity

        End Function

#End Region

#Region "Serialize Methods"

        ''' <summary>
        ''' Sums the size of each field in serialization order, and Serialize uses the total as the
        ''' stream's initial size. Adding or removing a field here without doing the same in
        ''' Serialize and Deserialize makes the size disagree with the bytes actually written.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            Dim ret As Integer = 0
            ret += Utility.SizeOf(sSchluessel)
            ret += Utility.SizeOf(sAusfText)
            ret += Utility.SizeOf(sPalettenNr)
            ret += Utility.SizeOf(sAusfGrp)
            ret += Utility.SizeOf(sPalettenNrZusatzprof)
            ret += Utility.SizeOf(sAusfTextZusatzprofil)
            ret += Utility.SizeOf(sFrei)


            Return ret
        End Function
        Public Function Serialize() As Byte() Implements ITransformable.Serialize
            ' The stream is created with the SizeOf total up front, so the same seven fields
            ' written below must be the ones counted there.
            Dim objStream As New ArchiveStream(SizeOf)
            ' Transformation stays Nothing until every write has succeeded. If any write throws,
            ' the exception leaves the method and no partial array is returned.
            Dim Transformation As Byte() = Nothing

            Try
                objStream.WriteBytes(Utility.Serialize(sSchluessel))
                objStream.WriteBytes(Utility.Serialize(sAusfText))
                objStream.WriteBytes(Utility.Serialize(sPalettenNr))
                objStream.WriteBytes(Utility.Serialize(sAusfGrp))
                objStream.WriteBytes(Utility.Serialize(sPalettenNrZusatzprof))
                objStream.WriteBytes(Utility.Serialize(sAusfTextZusatzprofil))
                objStream.WriteBytes(Utility.Serialize(sFrei))

                ' The byte array is taken inside Try, before the Finally block closes the stream,
                ' so the result is read while the stream is still open.
                Transformation = objStream.ToArray()
            Finally
                objStream.Flush()
                objStream.Close()
            End Try
            Return Transformation
        End Function
#End Region
    End Class
End Namespace
