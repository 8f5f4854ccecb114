Option Explicit On
Option Strict On
Option Infer Off

Imports Telbetra.Construction.Gateways.Hybrid
Imports Telbetra.Framework.IO

Namespace Types

    ''' <summary>
    ''' Struktur der Bewehrungseigenschaften.
    ''' </summary>
    '''
    ''' <remarks></remarks>
    Public NotInheritable Class WechselVerbindungBld
        Implements ISimpleCloneable(Of WechselVerbindungBld)
        Implements ITransformable

#Region " Implementation of VerbindungJe√ä [2204] "

        ''' <summary>
        ''' Die Art der Verbindung zum nachfolgenden Panzerprofil
        ''' </summary>
        ''' <remarks></remarks>
        Private m_iVbArt As Int16

        ''' <summary>
        ''' Pointer auf den Vebindungstext
        ''' </summary>
        ''' <remarks></remarks>
        Private m_iVbPtr As Int16

        ''' <summary>
        ''' Pointer auf den führenden Streifen
        ''' </summary>
        ''' <remarks></remarks>
        Private m_iUrVbPtr As Int16

        ''' <summary>
        ''' Füllstrübchen gegen Verzug
        ''' </summary>
        ''' <remarks></remarks>
        Private m_iTeil(2) As Int16

#End Region

#Region " Construction "

        ''' <summary>
        ''' Initializes a new instance of the <see cref="WechselVerbindungBld"/> class.
        ''' </summary>
        ''' <remarks>
        ''' Dieser Konstruktor dient als Standard Konstruktor.
        ''' </remarks>
        Public Sub New()
            ' Only the default constructor runs this. The byte-array constructor leaves the three
            ' elements to Deserialize.
            MyBase.New()

            'Initialize
            Utility.Initialize(Of Int16)(iTeil, 0S)

        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="WechselVerbindungBld"/> class.
        ''' </summary>
        ''' <param name="transformation"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal transformation As Byte())
            ' Field initializers run right after this call, so m_iTeil already holds its three
            ' elements when Deserialize fills it below. This constructor never calls
            ' Utility.Initialize and relies on the stored bytes for every element.
            MyBase.New()

            'Deserialize
            Me.Deserialize(transformation)

        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' Die Art der Verbindung zum nachfolgenden Panzerprofil
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property iVbArt() As Int16
            Get
                Return m_iVbArt
            End Get
            Set(ByVal value As Int16)
                m_iVbArt = value
            End Set
        End Property

        ''' <summary>
        ''' Pointer auf den Vebindungstext
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property iVbPtr() As Int16
            Get
                Return m_iVbPtr
            End Get
            Set(ByVal value As Int16)
                m_iVbPtr = value
            End Set
        End Property

        ''' <summary>
        ''' Pointer auf den führenden Streifen
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property iUrVbPtr() As Int16
            Get
                Return m_iUrVbPtr
            End Get
            Set(ByVal value As Int16)
                m_iUrVbPtr = value
            End Set
        End Property

        ''' <summary>
        ''' Füllstrübchen gegen Verzug
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property iTeil() As Int16()
            Get
                ' This returns the live array, not a copy. Element writes made through it change
                ' this object directly and bypass the length check in the setter.
                Return m_iTeil
            End Get
            Set(ByVal value As Int16())

                'Validate
                If (value Is Nothing) Then Throw New ArgumentNullException("value")
                ' The setter copies into the existing array instead of keeping the caller's one.
                ' The array therefore always stays at three elements and never shares storage with
                ' the argument. An array of any other length is rejected here before anything is
                ' copied.
                If (m_iTeil.Length <> value.Length) Then Throw New ArgumentOutOfRangeException("value")

                'Set value
                Array.Copy(value, 0L, m_iTeil, 0L, value.Length)

            End Set
        End Property

#End Region

#Region " Implementation of ITransformable "

        ''' <summary>
        ''' Define the structure description version.
        ''' </summary>
        ''' <remarks></remarks>
        Private Const s_Version As Int32 = 1

        ''' <summary>
        ''' Get the structure transformation description version.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Version() As Int32 _
            Implements ITransformable.Version
            Get
                ' One constant per class. It is the same value for every instance, whatever the
                ' field contents.
                Return WechselVerbindungBld.s_Version
            End Get
        End Property

        ''' <summary>
        ''' Initialize the structure with the given transformation data.
        ''' </summary>
        ''' <param name="transformation"></param>
        ''' <remarks>Used for the construction at runtime.</remarks>
        Public Sub Deserialize(ByVal transformation As Byte()) _
            Implements ITransformable.Deserialize

            Dim archive As New ArchiveStream(transformation)
            Try
                'Deserialize from archive
                Utility.Deserialize(archive, iVbArt)
                Utility.Deserialize(archive, iVbPtr)
                Utility.Deserialize(archive, iUrVbPtr)
                ' The fields are read in the same order that Serialize writes them and SizeOf
                ' counts them: iVbArt, iVbPtr, iUrVbPtr, iTeil. Reordering, adding or removing a
                ' field in one of the three places without the others breaks existing stored
                ' bytes.
                Utility.Deserialize(archive, iTeil)

            Finally
                ' The Finally block closes the archive even when a read fails. The exception still
                ' reaches the caller, and fields read before the failure keep their new values.
                archive.Flush()
                archive.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Create a clone of the current structure object.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Clone() As WechselVerbindungBld _
            Implements ISimpleCloneable(Of WechselVerbindungBld).Clone

            ' The default constructor is used, so the clone starts with its own zeroed iTeil
            ' before the values are copied over.
            Dim cloned As New WechselVerbindungBld
            cloned.iVbArt = Me.iVbArt
            cloned.iVbPtr = Me.iVbPtr
            cloned.iUrVbPtr = Me.iUrVbPtr
            ' The clone's constructor allocated its own three-element array. Copying the elements
            ' into it keeps the two objects from sharing one array.
            Array.Copy(Me.iTeil, 0L, cloned.iTeil, 0L, Me.iTeil.Length)

            Return cloned

        End Function

        ''' <summary>
        ''' Get the transformation size of the current structure.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SizeOf() As Int32 _
            Implements ITransformable.SizeOf

            Dim size As Int32 = 0
            ' This sum has to cover exactly the fields that Serialize writes. A field added to one
            ' list but not the other makes the size disagree with the bytes written.
            size += Utility.SizeOf(iVbArt)
            size += Utility.SizeOf(iVbPtr)
            size += Utility.SizeOf(iUrVbPtr)
            size += Utility.SizeOf(iTeil)

            Return size 'Total size

        End Function

        ''' <summary>
        ''' Transform the current structure to the corresponding transformation.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>Used for the modification at designtime.</remarks>
        Public Function Serialize() As Byte() _
            Implements ITransformable.Serialize

            'en dynamischen Speicherstream anlegen
            Dim archive As New ArchiveStream(Me.SizeOf)
            Serialize = Nothing
            Try
                'in den Datenstrom schreiben
                archive.WriteBytes(Utility.Serialize(iVbArt))
                archive.WriteBytes(Utility.Serialize(iVbPtr))
                archive.WriteBytes(Utility.Serialize(iUrVbPtr))
                archive.WriteBytes(Utility.Serialize(iTeil))

                'auf Bytes kopieren
                Serialize = archive.ToArray
            Finally
                ' The archive is closed whether or not a write failed. On failure the exception
                ' propagates and no byte array is returned.
                archive.Flush()
                archive.Close()
            End Try

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Struktur der Bewehrungseigenschaften.
    ''' </summary>
    '''
    ''' <remarks></remarks>
    Public NotInheritable Class WechselVerbindungPf
        Implements ISimpleCloneable(Of WechselVerbindungPf)
        Implements ITransformable

#Region " Implementation of VerbindungGD [2202] "

        ''' <summary>
        ''' Pointer auf den Vebindungstext
        ''' </summary>
        ''' <remarks></remarks>
        Private m_iVbPtr As Int16

        ''' <summary>
        ''' Pointer auf den führenden Streifen
        ''' </summary>
        ''' <remarks></remarks>
        Private m_iUrVbPtr As Int16

        ''' <summary>
        ''' Eigenschaften zur Lage des Stützblocks
        ''' </summary>
        ''' <remarks></remarks>
        Private m_iLage As Int16

        ''' <summary>
        ''' Position des Verzughilfczadn
        ''' </summary>
        ''' <remarks></remarks>
        Private m_iIdx As Int16

        ''' <summary>
        ''' Anzahl zusätzlicher Aussteiferungen
        ''' </summary>
        ''' <remarks></remarks>
        Private m_iAnr As Int16

#End Region

#Region " Construction "

        ''' <summary>
        ''' Initializes a new instance of the <see cref="WechselVerbindungPf"/> class.
        ''' </summary>
        ''' <remarks>
        ''' Dieser Konstruktor dient als Standard Konstruktor.
        ''' </remarks>
        Public Sub New()
            MyBase.New()

        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="WechselVerbindungPf"/> class.
        ''' </summary>
        ''' <param name="transformation"></param>
        ''' <remarks></remarks>
        Public Sub New(ByVal transformation As Byte())
            ' This runs the same Deserialize that callers can use later on an existing instance.
            ' Fields not present in the bytes keep their default of zero.
            MyBase.New()

            'Deserialize
            Me.Deserialize(transformation)

        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' Pointer auf den Vebindungstext
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property iVbPtr() As Int16
            Get
                Return m_iVbPtr
            End Get
            Set(ByVal value As Int16)
                m_iVbPtr = value
            End Set
        End Property

        ''' <summary>
        ''' Pointer auf den führenden Streifen
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property iUrVbPtr() As Int16
            Get
                Return m_iUrVbPtr
            End Get
            Set(ByVal value As Int16)
                m_iUrVbPtr = value
            End Set
        End Property

        ''' <summary>
        ''' Eigenschaften zur Lage des Stützblocks
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property iLage() As Int16
            Get
                Return m_iLage
            End Get
            Set(ByVal value As Int16)
                m_iLage = value
            End Set
        End Property

        ''' <summary>
        ''' Position des Verzughilfczadn
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property iIdx() As Int16
            Get
                Return m_iIdx
            End Get
            Set(ByVal value As Int16)
                m_iIdx = value
            End Set
        End Property

        ''' <summary>
        ''' Anzahl zusätzlicher Aussteiferungen
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property iAnr() As Int16
            Get
                Return m_iAnr
            End Get
            Set(ByVal value As Int16)
                m_iAnr = value
            End Set
        End Property

#End Region

#Region " Implementation of ITransformable "

        ''' <summary>
        ''' Define the structure description version.
        ''' </summary>
        ''' <remarks></remarks>
        Private Const s_Version As Int32 = 1

        ''' <summary>
        ''' Get the structure transformation description version.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public ReadOnly Property Version() As Int32 _
            Implements ITransformable.Version
            Get
                Return WechselVerbindungPf.s_Version
            End Get
        End Property

        ''' <summary>
        ''' Initialize the structure with the given transformation data.
        ''' </summary>
        ''' <param name="transformation"></param>
        ''' <remarks>Used for the construction at runtime.</remarks>
        Public Sub Deserialize(ByVal transformation As Byte()) _
            Implements ITransformable.Deserialize

            Dim archive As New ArchiveStream(transformation)
            Try
                'Deserialize from archive
                Utility.Deserialize(archive, iVbPtr)
                Utility.Deserialize(archive, iUrVbPtr)
                Utility.Deserialize(archive, iLage)
                Utility.Deserialize(archive, iIdx)
                Utility.Deserialize(archive, iAnr)

            Finally
                archive.Flush()
                archive.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Create a clone of the current structure object.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Clone() As WechselVerbindungPf _
            Implements ISimpleCloneable(Of WechselVerbindungPf).Clone

            ' All five fields are Int16 values, so copying them through the setters is enough to
            ' give an independent object.
            Return New WechselVerbindungPf() With {.iVbPtr = Me.iVbPtr, _
                                                   .iUrVbPtr = Me.iUrVbPtr, _
                                                   .iLage = Me.iLage, _
                                                   .iIdx = Me.iIdx, _
                                                   .iAnr = Me.iAnr}

        End Function

        ''' <summary>
        ''' Get the transformation size of the current structure.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function SizeOf() As Int32 _
            Implements ITransformable.SizeOf

            'Get size
            Dim size As Int32 = 0
            ' Keep this in step with the five writes in Serialize, because the archive is created
            ' with this size.
            size += Utility.SizeOf(iVbPtr)
            size += Utility.SizeOf(iUrVbPtr)
            size += Utility.SizeOf(iLage)
            size += Utility.SizeOf(iIdx)
            size += Utility.SizeOf(iAnr)

            Return size 'Total size

        End Function

        ''' <summary>
        ''' Transform the current structure to the corresponding transformation.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks>Used for the modification at designtime.</remarks>
        Public Function Serialize() As Byte() _
            Implements ITransformable.Serialize

            'en dynamischen Speicherstream anlegen
            Dim archive As New ArchiveStream(Me.SizeOf)
            Serialize = Nothing
            Try
                'in den Datenstrom schreiben
                archive.WriteBytes(Utility.Serialize(iVbPtr))
                archive.WriteBytes(Utility.Serialize(iUrVbPtr))
                archive.WriteBytes(Utility.Serialize(iLage))
                archive.WriteBytes(Utility.Serialize(iIdx))
                archive.WriteBytes(Utility.Serialize(iAnr))

                'auf Bytes kopieren
                Serialize = archive.ToArray
            Finally
                archive.Flush()
                archive.Close()
            End Try

        End Function

#End Region

    End Class

    ''' <summary>
    ''' Struktur der Wellenangabe
    ''' </summary>
    '''
    ''' <remarks></remarks>
    Public NotInheritable Class Welle
        Implements ISimpleCloneable(Of Welle)

#Region " Implementation of Wellollotab [2005] "

        ''' <summary>
        ''' Welle Angabe 1-Lcd, 2-Welldd, 3-Wmelddd
        ''' </summary>
        ''' <remarks></remarks>
        Private m_sProfArt As Char

        ''' <summary>
        ''' Wellenprofilbezeichnung
        ''' </summary>
        ''' <remarks></remarks>
        Private m_sKbez As New Telbetra.Construction.Text.FixedString(20)

        ''' <summary>
        ''' Abzugsmaß auf der Bedienseite
        ''' </summary>
        ''' <remarks></remarks>
        Private m_eAbzugBedienSeite As Single

        ''' <summary>
        ''' Abzugsmaß auf der gegenüberliegenden Seite
        ''' </summary>
        ''' <remarks></remarks>
        Private m_eAbzugEndSeite As Single

        ''' <summary>
        ''' Abzugsmaß in der Mitte
        ''' </summary>
        ''' <remarks></remarks>
        Private m_eAbzugMitte As Single

        ''' <summary>
        ''' Zeiger auf DXF-Text
        ''' </summary>
        ''' <remarks></remarks>
        Private m_iStdPtr As Int16

#End Region

#Region " Constructor "

        ''' <summary>
        ''' Initializes a new instance of the <see cref="Welle"/> class.
        ''' </summary>
        '''
        ''' <remarks></remarks>
        Public Sub New()
            ' Welle implements only cloning, not ITransformable. It has no byte-array constructor
            ' and no Serialize or Deserialize.
            MyBase.New()

        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' Welle Angabe
        '''
        '''<remarks>1=Lcd, 2=Welldd, 3=Wmelddd</remarks>
        '''</summary>
        '''
        Public Property sProfArt() As Char
            Get
                Return m_sProfArt
            End Get
            Set(ByVal value As Char)
                m_sProfArt = value
            End Set
        End Property

        ''' <summary>
        ''' Wellenprofilbezeichnung
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property sKbez() As Telbetra.Construction.Text.FixedString
            Get
                ' Callers get the stored FixedString itself, so changes made through it affect
                ' this object. The setter never keeps the caller's instance. It builds a new
                ' FixedString with the length of the one it replaces, so the 20 from the field
                ' declaration carries over whatever length the argument has.
                Return m_sKbez
            End Get
            Set(ByVal value As Telbetra.Construction.Text.FixedString)

                'Validate
                If (value Is Nothing) Then Throw New ArgumentNullException("value")

                'Set value
                m_sKbez = New Telbetra.Construction.Text.FixedString(m_sKbez.Length, value)

            End Set
        End Property

        ''' <summary>
        ''' Abzugsmaß auf der Bedienseite
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property eAbzugBedienSeite() As Single
            Get
                Return m_eAbzugBedienSeite
            End Get
            Set(ByVal value As Single)
                m_eAbzugBedienSeite = value
            End Set
        End Property

        ''' <summary>
        ''' Abzugsmaß auf der gegenüberliegenden Seite
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property eAbzugEndSeite() As Single
            Get
                Return m_eAbzugEndSeite
            End Get
            Set(ByVal value As Single)
                m_eAbzugEndSeite = value
            End Set
        End Property

        ''' <summary>
        ''' Abzugsmaß in der Mitte
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property eAbzugMitte() As Single
            Get
                Return m_eAbzugMitte
            End Get
            Set(ByVal value As Single)
                m_eAbzugMitte = value
            End Set
        End Property

        ''' <summary>
        ''' Zeiger auf DXF-Text
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Property iStdPtr() As Int16
            Get
                Return m_iStdPtr
            End Get
            Set(ByVal value As Int16)
                m_iStdPtr = value
            End Set
        End Property

#End Region

#Region " Implementation of ISimpleCloneable(Of Welle) "

        ''' <summary>
        ''' Clone the <see cref="Welle"/> object to a new <see cref="Welle"/>.
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Clone() As Welle _
            Implements ISimpleCloneable(Of Welle).Clone

            ' sKbez is cloned here and then copied once more by the property setter into a new
            ' FixedString of the current length. The clone therefore shares no text object with
            ' the original.
            Return New Welle() With {.sProfArt = Me.sProfArt, _
                                     .sKbez = Me.sKbez.Clone, _
                                     .eAbzugBedienSeite = Me.eAbzugBedienSeite, _
                                     .eAbzugEndSeite = Me.eAbzugEndSeite, _
                                     .eAbzugMitte = Me.eAbzugMitte, _
                                     .iStdPtr = Me.iStdPtr}

        End Function

#End Region

    End Class

    ''' <summary>
    ''' WertePanzerProfile
    ''' </summary>
    Public NotInheritable Class WertePanzerProfile
        Implements ISimpleCloneable(Of WertePanzerProfile)
        Implements ITransformable

#Region " Implementation of WertePanzerProfile [2014] "
        ''' <summary>
        ''' Anzahl der Profile
        ''' </summary>
        Private m_iStck As Int16

        ''' <summary>
        ''' Lauflänge der Profile
        ''' </summary>
        Private m_eLfm As Single

#End Region

#Region " Construction "

        ''' <summary>
        ''' Initializes a new instance of the <see cref="WertePanzerProfile"/> class.
        ''' </summary>
        Public Sub New()
            MyBase.New()

        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="WertePanzerProfile"/> class.
        ''' </summary>
        ''' <param name="transformation"></param>
        Public Sub New(ByVal transformation As Byte())
            ' The values come from Deserialize: iStck first, then eLfm.
            MyBase.New()

            'Deserialize
            Me.Deserialize(transformation)

        End Sub

#End Region

#Region " Properties "

        ''' <summary>
        ''' Anzahl der Profile
        ''' </summary>
        '''
        Public Property iStck() As Int16
            Get
                Return m_iStck
            End Get
            Set(ByVal value As Int16)
                m_iStck = value
            End Set
        End Property

        ''' <summary>
        ''' Lauflänge der Profile
        ''' </summary>
        '''
        Public Property eLfm() As Single
            Get
                Return m_eLfm
            End Get
            Set(ByVal value As Single)
                m_eLfm = value
            End Set
        End Property

#End Region

#Region " Implementation of ITransformable "

        ''' <summary>
        ''' Define the structure description version.
        ''' </summary>
        Private Const s_Version As Int32 = 1

        ''' <summary>
        ''' Get the structure transformation description version.
        ''' </summary>
        ''' <value></value>
        ''' <returns></returns>
        Public ReadOnly Property Version() As Int32 _
            Implements ITransformable.Version
            Get
                Return WertePanzerProfile.s_Version
            End Get
        End Property

        ''' <summary>
        ''' Initialize the structure with the given transformation data.
        ''' </summary>
        ''' <param name="transformation"></param>
        'Used for the construction at runtime.
        Public Sub Deserialize(ByVal transformation As Byte()) _
            Implements ITransformable.Deserialize

            Dim archive As New ArchiveStream(transformation)
            Try
                'Deserialize from archive
                Utility.Deserialize(archive, iStck)
                Utility.Deserialize(archive, eLfm)

            Finally
                ' The archive is closed even when a read fails. If the failure comes after iStck,
                ' that field keeps its new value.
                archive.Flush()
                archive.Close()
            End Try

        End Sub

        ''' <summary>
        ''' Create a clone of the current structure object.
        ''' </summary>
        ''' <returns></returns>
        Public Function Clone() As WertePanzerProfile _
            Implements ISimpleCloneable(Of WertePanzerProfile).Clone

            ' Both fields are value types, so copying them through the setters yields a fully
            ' independent object.
            Return New WertePanzerProfile() With {.iStck = Me.iStck, _
                                                  .eLfm = Me.eLfm}

        End Function

        ''' <summary>
        ''' Get the transformation size of the current structure.
        ''' </summary>
        ''' <returns></returns>
        Public Function SizeOf() As Int32 _
            Implements ITransformable.SizeOf

            Dim size As Int32 = 0
            ' This has to cover the same two fields that Serialize writes, because the archive is
            ' created with this size.
            size += Utility.SizeOf(iStck)
            size += Utility.SizeOf(eLfm)

            Return size 'Total size

        End Function

        ''' <summary>
        ''' Transform the current structure to the corresponding transformation.
        ''' </summary>
        ''' <returns></returns>
        'Used for the modification at designtime.
        Public Function Serialize() As Byte() _
            Implements ITransformable.Serialize

            'en dynamischen Speicherstream anlegen
            Dim archive As New ArchiveStream(Me.SizeOf)
            Serialize = Nothing
            Try
                'in den Datenstrom schreiben
                archive.WriteBytes(Utility.Serialize(iStck))
                archive.WriteBytes(Utility.Serialize(eLfm))

                'auf Bytes kopieren
                Serialize = archive.ToArray
            Finally
                ' The archive is closed even when a write fails; the exception then reaches the
                ' caller.
                archive.Flush()
                archive.Close()
            End Try

        End Function

#End Region

    End Class

End Namespace
