' Holds one descriptor of many fields, some plain bytes and some nested objects, and converts it
' to and from a byte series. Serialize sizes its stream with SizeOf and then writes every field
' from profart through sEigenWert in declaration order. Deserialize reads them back in that order,
' filling the nested objects held since construction, and the byte-array constructor runs that
' read right after the field initializers. Clone copies the plain bytes and clones each nested
' object. The field order used by SizeOf, Serialize and Deserialize is the byte layout itself:
' reordering, adding or removing one field in one method alone shifts every field after it.
#Region "Imports"

Imports Telbetra
Imports Telbetra.Framework.IO
Imports Telbetra.Framework.Math
#End Region

Namespace Types
    ''' <summary>
    ''' Deskriptor für Profilzusatzangaben
    ''' </summary>
    Public NotInheritable Class UMbldzusatzprofil
        Implements ISimpleCloneable(Of UMbldzusatzprofil)
        Implements ITransformable

#Region "Fields"
        ''' <summary>
        ''' Exposed through Version only; the byte series written by Serialize does not contain it.
        ''' </summary>
        Private Const s_Version As Integer = 1
#End Region

#Region "Ctor & finalizer"

        ''' <summary>
        ''' Initializes a new instance of the <see cref="UMbldzusatzprofil" /> class.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Initializes a new instance of the <see cref="UMbldzusatzprofil" /> class.
        ''' </summary>
        Public Sub New(transformation As Byte())
            ' The field initializers have already created each nested object, so Deserialize has a
            ' target for every read.
            Deserialize(transformation)
        End Sub
#End Region

#Region "Public Properties"

        ''' <summary>
        ''' A plain byte with no range check; every value from 0 to 255 is stored unchanged.
        ''' </summary>
        Private m_profart As Byte
        Public Property profart As Byte
            Get
                Return m_profart
            End Get
            Set(value As Byte)
                m_profart = value
            End Set
        End Property

        ''' <summary>
        ''' Never Nothing: the initializer creates it and the setter throws ArgumentNullException on
        ''' Nothing. The getter returns the held instance, so a caller that changes it changes this
        ''' descriptor, and a setter call stores the passed reference rather than a copy.
        ''' </summary>
        Private m_profnr As New Byte11()
        Public Property profnr As Byte11
            Get
                Return m_profnr
            End Get
            Set(value As Byte11)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_profnr = value
            End Set
        End Property

        Private m_formel As New Byte30()
        Public Property formel As Byte30
            Get
                Return m_formel
            End Get
            Set(value As Byte30)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_formel = value
            End Set
        End Property

        ''' <summary>
        ''' Like the other plain byte fields, it is serialized on its own through Utility.Serialize
        ''' and read back by Utility.Deserialize(Of Byte).
        ''' </summary>
        Private m_sKz As Byte
        Public Property sKz As Byte
            Get
                Return m_sKz
            End Get
            Set(value As Byte)
                m_sKz = value
            End Set
        End Property

        ''' <summary>
        ''' The same non-Nothing rule as profnr holds here and for every other nested field in this
        ''' class.
        ''' </summary>
        Private m_iEinheitenNr As New Byte2()
        Public Property iEinheitenNr As Byte2
            Get
                Return m_iEinheitenNr
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_iEinheitenNr = value
            End Set
        End Property

        Private m_yWinkel As Byte
        Public Property yWinkel As Byte
            Get
                Return m_yWinkel
            End Get
            Set(value As Byte)
                m_yWinkel = value
            End Set
        End Property

        Private m_yLage As Byte
        Public Property yLage As Byte
            Get
                Return m_yLage
            End Get
            Set(value As Byte)
                m_yLage = value
            End Set
        End Property

        Private m_eBreite As New Byte4()
        Public Property eBreite As Byte4
            Get
                Return m_eBreite
            End Get
            Set(value As Byte4)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_eBreite = value
            End Set
        End Property

        Private m_sFormelErw As New Byte70()
        Public Property sFormelErw As Byte70
            Get
                Return m_sFormelErw
            End Get
            Set(value As Byte70)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sFormelErw = value
            End Set
        End Property

        Private m_iLieferArt As New Byte2()
        Public Property iLieferArt As Byte2
            Get
                Return m_iLieferArt
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_iLieferArt = value
            End Set
        End Property

        Private m_sProfilErw As New Byte9()
        Public Property sProfilErw As Byte9
            Get
                Return m_sProfilErw
            End Get
            Set(value As Byte9)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sProfilErw = value
            End Set
        End Property

        Private m_sProfilVariante As New Byte20()
        Public Property sProfilVariante As Byte20
            Get
                Return m_sProfilVariante
            End Get
            Set(value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sProfilVariante = value
            End Set
        End Property

        ''' <summary>
        ''' No check ties sWebVon to sWebBis, or sSebVon to sSebBis; any two bytes are stored as
        ''' given.
        ''' </summary>
        Private m_sWebVon As Byte
        Public Property sWebVon As Byte
            Get
                Return m_sWebVon
            End Get
            Set(value As Byte)
                m_sWebVon = value
            End Set
        End Property

        Private m_sWebBis As Byte
        Public Property sWebBis As Byte
            Get
                Return m_sWebBis
            End Get
            Set(value As Byte)
                m_sWebBis = value
            End Set
        End Property

        Private m_sSebVon As Byte
        Public Property sSebVon As Byte
            Get
                Return m_sSebVon
            End Get
            Set(value As Byte)
                m_sSebVon = value
            End Set
        End Property

        Private m_sSebBis As Byte
        Public Property sSebBis As Byte
            Get
                Return m_sSebBis
            End Get
            Set(value As Byte)
                m_sSebBis = value
            End Set
        End Property

        ''' <summary>
        ''' sEigenKey, iOperator and sEigenWert are the last three fields in the layout, read and
        ''' written after the four plain bytes before them.
        ''' </summary>
        Private m_sEigenKey As New Byte20()
        Public Property sEigenKey As Byte20
            Get
                Return m_sEigenKey
            End Get
            Set(value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sEigenKey = value
            End Set
        End Property

        Private m_iOperator As New Byte2()
        Public Property iOperator As Byte2
            Get
                Return m_iOperator
            End Get
            Set(value As Byte2)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_iOperator = value
            End Set
        End Property

        Private m_sEigenWert As New Byte20()
        Public Property sEigenWert As Byte20
            Get
                Return m_sEigenWert
            End Get
            Set(value As Byte20)
                If value Is Nothing Then
                    Throw New ArgumentNullException("value")
                End If
                m_sEigenWert = value
            End Set
        End Property

#End Region

#Region "ITransformable"

        Public ReadOnly Property Version As Integer Implements ITransformable.Version
            Get
                Return s_Version
            End Get
        End Property

        ''' <summary>
        ''' Each read takes the next bytes from the stream, so the order below has to match
        ''' Serialize exactly; a stream that ends early makes one of these reads fail, and the
        ''' fields already read keep their new values.
        ''' </summary>
        Public Sub Deserialize(transformation() As Byte) Implements ITransformable.Deserialize
            Dim stream As New ArchiveStream(transformation)
            Try
                ' Passed as a property: if the parameter is ByRef, Visual Basic copies the value
                ' read back through the setter once the call returns.
                Utility.Deserialize(Of Byte)(stream, Me.profart)
                ' The cast expression is not assignable, so the read must change the existing
                ' profnr object in place rather than swap it.
                Utility.Deserialize(stream, DirectCast(Me.profnr, ITransformable))
                Utility.Deserialize(stream, DirectCast(Me.formel, ITransformable))
                Utility.Deserialize(Of Byte)(stream, Me.sKz)
                Utility.Deserialize(stream, DirectCast(Me.iEinheitenNr, ITransformable))
                Utility.Deserialize(Of Byte)(stream, Me.yWinkel)
                Utility.Deserialize(Of Byte)(stream, Me.yLage)
                Utility.Deserialize(stream, DirectCast(Me.eBreite, ITransformable))
                ' Reads into the object already held in sFormelErw, which is why its setter never
                ' lets the field become Nothing.
                Utility.Deserialize(stream, DirectCast(Me.sFormelErw, ITransformable))
                Utility.Deserialize(stream, DirectCast(Me.iLieferArt, ITransformable))
                Utility.Deserialize(stream, DirectCast(Me.sProfilErw, ITransformable))
                Utility.Deserialize(stream, DirectCast(Me.sProfilVariante, ITransformable))
                ' Four plain bytes in a row: sWebVon, sWebBis, sSebVon and sSebBis, in the same
                ' order as in SizeOf and Serialize.
                Utility.Deserialize(Of Byte)(stream, Me.sWebVon)
                Utility.Deserialize(Of Byte)(stream, Me.sWebBis)
                Utility.Deserialize(Of Byte)(stream, Me.sSebVon)
                Utility.Deserialize(Of Byte)(stream, Me.sSebBis)
                Utility.Deserialize(stream, DirectCast(Me.sEigenKey, ITransformable))
                Utility.Deserialize(stream, DirectCast(Me.iOperator, ITransformable))
                Utility.Deserialize(stream, DirectCast(Me.sEigenWert, ITransformable))
            Finally
                ' Runs whether or not a read threw, so the stream is always closed; any exception
                ' still reaches the caller.
                stream.Flush()
                stream.Close()
            End Try
        End Sub

#End Region

        Public Function Clone() As UMbldzusatzprofil Implements ISimpleCloneable(Of UMbldzusatzprofil).Clone
            ' Plain byte fields copy by value and every nested field is cloned, so the copy and
            ' the original share no nested instance.
            Return New UMbldzusatzprofil() With {
                    .profart = Me.profart,
                    .profnr = Me.profnr.Clone(),
                    .formel = Me.formel.Clone(),
                    .sKz = Me.sKz,
                    .iEinheitenNr = Me.iEinheitenNr.Clone(),
                    .yWinkel = Me.yWinkel,
                    .yLage = Me.yLage,
                    .eBreite = Me.eBreite.Clone(),
                    .sFormelErw = Me.sFormelErw.Clone(),
                    .iLieferArt = Me.iLieferArt.Clone(),
                    .sProfilErw = Me.sProfilErw.Clone(),
                    .sProfilVariante = Me.sProfilVariante.Clone(),
                    .sWebVon = Me.sWebVon,
                    .sWebBis = Me.sWebBis,
                    .sSebVon = Me.sSebVon,
                    .sSebBis = Me.sSebBis,
                    .sEigenKey = Me.sEigenKey.Clone(),
                    .iOperator = Me.iOperator.Clone(),
                    .sEigenWert = Me.sEigenWert.Clone()
                    }
        End Function

        ''' <summary>
        ''' Gibt die Anzahl von Bytes zurück, die für die Serialisierung benötigt werden.
        ''' </summary>
        Public Function SizeOf() As Integer Implements ITransformable.SizeOf
            ' Adds up the size of each field in serialization order; Serialize uses the total as
            ' the starting size of its stream, so every field written there must also be counted
            ' here.
            Return 0 +
                Utility.SizeOf(Me.profart) +
                Utility.SizeOf(DirectCast(Me.profnr, ITransformable)) +
                Utility.SizeOf(DirectCast(Me.formel, ITransformable)) +
                Utility.SizeOf(Me.sKz) +
                Utility.SizeOf(DirectCast(Me.iEinheitenNr, ITransformable)) +
                Utility.SizeOf(Me.yWinkel) +
                Utility.SizeOf(Me.yLage) +
                Utility.SizeOf(DirectCast(Me.eBreite, ITransformable)) +
                Utility.SizeOf(DirectCast(Me.sFormelErw, ITransformable)) +
                Utility.SizeOf(DirectCast(Me.iLieferArt, ITransformable)) +
                Utility.SizeOf(DirectCast(Me.sProfilErw, ITransformable)) +
                Utility.SizeOf(DirectCast(Me.sProfilVariante, ITransformable)) +
                Utility.SizeOf(Me.sWebVon) +
                Utility.SizeOf(Me.sWebBis) +
                Utility.SizeOf(Me.sSebVon) +
                Utility.SizeOf(Me.sSebBis) +
                Utility.SizeOf(DirectCast(Me.sEigenKey, ITransformable)) +
                Utility.SizeOf(DirectCast(Me.iOperator, ITransformable)) +
                Utility.SizeOf(DirectCast(Me.sEigenWert, ITransformable))
        End Function

        ''' <summary>
        ''' Erzeugt eine Byte-Serie, die den Inhalt dieser Klasse repräsentiert.
        ''' </summary>
        Public Function Serialize() As Byte() Implements ITransformable.Serialize

            ' The stream starts with the size SizeOf computes and is then filled field by field.
            Dim stream As New ArchiveStream(Me.SizeOf())
            Dim transformation As Byte() = Nothing

            Try

                ' Each field is turned into its own byte series and appended; appending in
                ' declaration order gives the layout that Deserialize expects.
                stream.WriteBytes(Utility.Serialize(Me.profart))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.profnr, ITransformable)))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.formel, ITransformable)))
                stream.WriteBytes(Utility.Serialize(Me.sKz))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.iEinheitenNr, ITransformable)))
                stream.WriteBytes(Utility.Serialize(Me.yWinkel))
                stream.WriteBytes(Utility.Serialize(Me.yLage))
                ' Nested objects are serialized through their ITransformable implementation, so
                ' their own field order decides the bytes inside this span.
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.eBreite, ITransformable)))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.sFormelErw, ITransformable)))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.iLieferArt, ITransformable)))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.sProfilErw, ITransformable)))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.sProfilVariante, ITransformable)))
                stream.WriteBytes(Utility.Serialize(Me.sWebVon))
                stream.WriteBytes(Utility.Serialize(Me.sWebBis))
                stream.WriteBytes(Utility.Serialize(Me.sSebVon))
                stream.WriteBytes(Utility.Serialize(Me.sSebBis))
                ' The final three writes end the series; a field added after sEigenWert needs
                ' matching lines in SizeOf, Deserialize and Clone.
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.sEigenKey, ITransformable)))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.iOperator, ITransformable)))
                stream.WriteBytes(Utility.Serialize(DirectCast(Me.sEigenWert, ITransformable)))

                ' Taken before the Finally block closes the stream.
                transformation = stream.ToArray()

            Finally
                stream.Flush()
                stream.Close()
            End Try

            ' Only reached on success; if a write throws, the exception leaves after the stream is
            ' closed and no array is returned.
            Return transformation
        End Function
    End Class
End Namespace
